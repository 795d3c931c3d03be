Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Partial Public Class SecGenerate

    Private MaxLft As Double                            'record the most negative offset found here
    Private MaxRgt As Double                            'record the most positive offset found here
    ''' <summary>
    ''' Distinct section stations; Accept builds one block for each that has checked rows.
    ''' </summary>
    Private StaLst As New List(Of Double)
    ''' <summary>
    ''' Replaced on each alignment change; HorOid is used in Accept to turn series points into
    ''' offsets.
    ''' </summary>
    Private AliInf As New Alignments.AlignInfo
    Private ObjKey As String = "SecGenVue"

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click

        If SecGrd.RowCount > 0 Then                                                                         'we have data, lets go to town
            Dim Results As List(Of String)                                                                  'hold the list of names in db
            Using AcTrans As Transaction = ActDbs().TransactionManager.StartTransaction                     'start a transaction 
                Dim AcBlkTblRcd As BlockTableRecord = ModelSpace(ActDbs(), OpenMode.ForWrite)               'open modelspace for write
                Dim AcBlkDef As BlockTableRecord            'section block def record
                Results = BlockList(ActDbs(), False, False)     'get the current blocknames
                For Each BlkNam As String In Results            'step thru the list
                    ' The trailing space keeps blocks of an alignment whose name merely starts
                    ' with this one, such as "Main2" for "Main", out of the erase.
                    If BlkNam.StartsWith(AliLst.Text & " ") Then    'this is section
                        AcBlkDef = BlockRecByName(ActDbs(), BlkNam, OpenMode.ForWrite)
                        ' Only blocks carrying a numeric 16-character prefix and a comma in their
                        ' Comments are erased, so other blocks that share the alignment-name
                        ' prefix survive the redefine.
                        If Not AcBlkDef.IsErased AndAlso AcBlkDef.Comments.Length >= 16 AndAlso AcBlkDef.Comments.Contains(",") AndAlso IsNumeric(AcBlkDef.Comments.Substring(0, 16)) Then
                            AcBlkDef.Erase()            'let them go
                        End If
                    End If
                Next
                ' Runs after the erases so the audit sees the removed definitions.
                BlockAudit(ActDbs())                        'check for orphans
                LayerAdd(ActDbs(), GrdLay.Text, 8)          'make this layer
                LayerAdd(ActDbs(), TxtLay.Text, 8)          'and this one
                ProgressInit(ActEdt(), "Processing: ", StaLst.Count)        'set up the progress routine

                For Each SectionSta As Double In StaLst             'Go thru the section list
                    Dim ColumnIdx As New List(Of Integer)           'hold the index's to the stas that fit this section
                    Dim MinElv As Double = Double.MaxValue          'and the min elevation
                    Dim MaxElv As Double = Double.MinValue          'and the max elevation
                    For Idx As Integer = 0 To SecGrd.RowCount - 1                   'loop thru the grid
                        ' Only checked rows take part; rows left unchecked do not add a series or
                        ' widen the elevation range.
                        If SecGrd.Item(0, Idx).Value = True Then                     'ok this is active
                            Dim CheckSta As Double = SecGrd.Item(1, Idx).Value      'get the station for this column
                            ' Grid stations come from StaLst when loaded, so the 0.1 tolerance
                            ' only absorbs rounding between the two.
                            If CheckSta.FuzzEqual(SectionSta, 0.1) Then                  'this column matches
                                ColumnIdx.Add(Idx)                                  'save this idx
                                MinElv = Math.Min(MinElv, SecGrd.Item(5, Idx).Value)    'min elevation
                                MaxElv = Math.Max(MaxElv, SecGrd.Item(6, Idx).Value)    'max elevation
                            End If
                        End If
                    Next
                    ' A station whose rows are all unchecked builds no block, and its sentinel Min
                    ' and Max values are never used.
                    If ColumnIdx.Count > 0 Then                     'this is a valid column, lets build it
                        Dim GridLeft As Double = GrdLft.Text.ToDouble       'get the current values on the params screen
                        ' The bottom uses the negated interval and the top the positive one, the
                        ' same pattern HorInt_Validated uses for left and right.
                        Dim GridBot As Double = RoundBy(MinElv, -VerInt.Text.ToDouble)
                        Dim GridRight As Double = GrdRgt.Text.ToDouble
                        Dim GridTop As Double = RoundBy(MaxElv, VerInt.Text.ToDouble)
                        Dim GridLower As New Point3d(GridLeft, GridBot, 0)
                        Dim GridUpper As New Point3d(GridRight, GridTop, 0)
                        Dim AliSta As String = AliLst.Text & " " & Format(SectionSta, AliStaFmt)            'section name
                        DrawInit(AliSta, VerScl.Text.ToDouble)              'initialize the block for this view
                        DrawSetParms(GrdLay.Text, TxtLay.Text, TxtHgt.Text.ToDouble)        'set parameters
                        DrawGrid(AliSta, GridLower, GridUpper, New Point3d(HorInt.Text.ToDouble, VerInt.Text.ToDouble, 0))       'draw the grid
                        ' The station label sits at offset 0, 3.5 text heights below the grid, at
                        ' twice the text height; with a height of 0.5 it lands 1.75 below GridBot
                        ' and is 1.0 tall.
                        DrawLabel(AliSta, Format(SectionSta, AliStaFmt), New Point3d(0, GridLower.Y - (TxtHgt.Text.ToDouble * 3.5), 0), TxtHgt.Text.ToDouble * 2, 2, 0)
                        For Each SerIdx As Integer In ColumnIdx                         'ok step thru the list of series crossing this section
                            Dim SerOid As ObjectId = SecGrd.Item(0, SerIdx).Tag     'get the Objectid
                            Dim LftOfs As Double = SecGrd.Item(3, SerIdx).Value     'and the Offset of the left end
                            Dim SerPly As Polyline3d = SerOid.GetObject(OpenMode.ForRead)
                            ' Points whose station and offset cannot be evaluated are dropped, so
                            ' SerOff can hold fewer points than the polyline.
                            Dim SerOff As New List(Of Point2d)              'the poly3d should have one point per calculated station, do a check
                            For Each SerPnt As Point3d In SupExtCurve.Points(SerPly)    'so go thru the points and find the offset
                                Dim ChkSta As Double                        'we need these but do not need them
                                Dim ChkOff As Double                        'but reuse these for each point
                                If Alignments.StationOffset(AliInf.HorOid, SerPnt.Y, SerPnt.X, ChkSta, ChkOff) Then      'evaluate the position
                                    ' X is the offset from the alignment and Y the elevation,
                                    ' matching the grid axes.
                                    SerOff.Add(New Point2d(ChkOff, SerPnt.Z))           'if we have the offset add it. Store the elevation as y value
                                End If
                            Next
                            DrawView(AliSta, SerOff, ColorShown(SerPly), ObjectId.Null, LtypeShown(SerPly))     'and draw it
                        Next
                    End If
                    ProgressBump(ActEdt())                                          'update the progressbar
                Next
                ProgressStop(ActEdt())                                              'stop the progress indicator
                ' Nothing is committed until every section is drawn; if anything throws first,
                ' disposing the transaction uncommitted discards the erases and the partial
                ' drawing.
                AcTrans.Commit()                                    'commit the section block redefine
            End Using
            ' Reached only after the commit.
            Close()
        Else
            MsgBox("No Section Series Defined", MsgBoxStyle.Exclamation, Text)
        End If

    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Close()
    End Sub
    Private Sub AliLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliLst.SelectedIndexChanged
        ' Rows are cleared first so a failed or empty alignment leaves an empty grid.
        SecGrd.Rows.Clear()
        StaLst.Clear()
        Using AcTrans As Transaction = ActDbs().TransactionManager.StartTransaction                     'start a transaction 
            AliInf = Alignments.GetInfo(AliLst.Text)                                                        'get this alignment
            If AliInf.HorOid.IsValid Then                                                                       'if we are good
                CenBeg.Text = Format(AliInf.BegSta, AliStaFmt)
                ' Without this app id no rows are loaded, even for a valid alignment.
                If HasAppId(ActDbs(), "DSMW_SECSRC") Then
                    ' Ordered by station, so the rows load sorted and Accept builds the sections in
                    ' station order.
                    Dim CurIds As List(Of ObjectId) = ComSections.GetAllSectionIds(AliInf.HorOid).OrderBy(Function(SecId) ComSections.GetSectionInfo(SecId.GetObject(OpenMode.ForRead), True).StaVal).ToList()
                    If CurIds.Count > 0 Then
                        Dim LastGoodSta As Double = 0
                        ProgressInit(ActEdt(), "Evaluating", CurIds.Count)
                        For Each CurId As ObjectId In CurIds
                            Dim SecPly As Polyline3d = CurId.GetObject(OpenMode.ForRead)    'get the object
                            Dim CurInf As ComSections.SectionInfo = ComSections.GetSectionInfo(SecPly, True)
                            LastGoodSta = RoundTo(CurInf.StaVal, 1)
                            If (StaLst.Count > 0) Then                      'do we have an extant list
                                ' Snapping to a station already listed within 0.11 gives series at
                                ' nearly the same station one shared value, so Accept groups them
                                ' into one section.
                                Dim CloseSta As Double = StaLst.Closest(CurInf.StaVal, False)       'does the new sta fit?
                                If Math.Abs(CloseSta - CurInf.StaVal) < 0.11 Then   'need total precision here.
                                    LastGoodSta = CloseSta
                                End If
                            End If
                            SecGrd.Rows.Add(True, LastGoodSta, CurInf.SerNam, CurInf.BegOfs, CurInf.EndOfs, CurInf.MinElv, CurInf.MaxElv)   'load the grid
                            ' Accept reads the series ObjectId back from this Tag.
                            SecGrd.Item(0, SecGrd.RowCount - 1).Tag = CurId             'tag the item with the series Objectid
                            StaLst.CheckAdd(LastGoodSta)
                            ProgressBump(ActEdt())
                        Next
                        ProgressStop(ActEdt())
                        ' Sorted so sections are built in station order.
                        StaLst.Sort()
                    End If
                End If
                ' This is enabled even when no sections were found, so Accept_Click checks
                ' RowCount itself.
                Accept.Enabled = True
            End If
            AcTrans.Commit()
            CalcRange()
        End Using
    End Sub
    Private Sub HorInt_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles HorInt.Validated
        ' Also called from CalcRange with Nothing arguments, after MaxLft and MaxRgt are
        ' refreshed.
        GrdLft.Text = RoundBy(MaxLft, -HorInt.Text.ToDouble).ToString("0.00")
        GrdRgt.Text = RoundBy(MaxRgt, HorInt.Text.ToDouble).ToString("0.00")
    End Sub
    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, including Cancel and the close after Accept.
        RegPutValue("MapWorks", "SecGenSet", "HorInt", HorInt.Text)     'save the interval for next pass
        RegPutValue("MapWorks", "SecGenSet", "VerInt", VerInt.Text)     'save the interval for next pass
        RegPutValue("MapWorks", "SecGenSet", "VerScl", VerScl.Text)     'save the Exaggeration for next pass
        RegPutValue("MapWorks", "SecGenSet", "GrdLay", GrdLay.Text)     'save the grid layer for next pass
        RegPutValue("MapWorks", "SecGenSet", "TxtLay", TxtLay.Text)     'save the text layer for next pass
        RegPutValue("MapWorks", "SecGenSet", "TxtHgt", TxtHgt.Text)     'save the Text height for next pass
    End Sub
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If (DarkTheme(ActEdt())) Then SetDark(Me, AppSupport.AppUseBlu)  'do we use dark theme
        If Not Debugger.IsAttached Then Text = "MapWorks " & Text       'reset the form text
        HorInt.Text = RegGetValue("MapWorks", "SecGenSet", "HorInt", "10.0")    'last horizontal interval
        VerInt.Text = RegGetValue("MapWorks", "SecGenSet", "VerInt", "10.0")    'last vertical interval
        VerScl.Text = RegGetValue("MapWorks", "SecGenSet", "VerScl", "1.0")     'last exaggeration
        GrdLay.Text = RegGetValue("MapWorks", "SecGenSet", "GrdLay", "0")       'last grid layer
        TxtLay.Text = RegGetValue("MapWorks", "SecGenSet", "TxtLay", "0")       'last Text layer
        TxtHgt.Text = RegGetValue("MapWorks", "SecGenSet", "TxtHgt", "0.5")     'last Text height
        Using AcTrans As Transaction = ActDbs().TransactionManager.StartTransaction                 'start a transaction 
            ' This local list hides the combo box of the same name, so the combo must be reached
            ' through Me.
            Dim AliLst As List(Of String) = Alignments.GetList()                    'get the list of alignments
            If AliLst.Count > 0 Then                                                'see if we found any
                Me.AliLst.Items.AddRange(AliLst.ToArray)                             'yes, add them
                ' Setting SelectedIndex raises SelectedIndexChanged, which loads the grid inside
                ' this transaction, before the layer lists are filled.
                Me.AliLst.SelectedIndex = 0                                         'and select the first one
            End If
            Dim Layers As List(Of String) = LayerList(ActDbs(), False)                  'get the list of layers
            GrdLay.Items.AddRange(Layers.ToArray)                                        'and add it to that combobox
            TxtLay.Items.AddRange(Layers.ToArray)                                        'and add it to that combobox
            AcTrans.Commit()
        End Using
    End Sub
    Private Sub SecGrd_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles SecGrd.CellContentClick
        CalcRange()
    End Sub
    Private Sub SecGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SecGrd.CurrentCellDirtyStateChanged
        ' A checkbox edit is otherwise held until the cell loses focus, so CalcRange would read
        ' the old checked state.
        If (SecGrd.IsCurrentCellDirty) Then SecGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt(), ObjKey)
    End Sub
    Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        SecGrd.Copy
    End Sub
    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SecGrd.SendToExcel(False)
    End Sub
    Private Sub TbrPrt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        SecGrd.SendToBrowser
    End Sub
    Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        SecGrd.SendToFile
    End Sub
    Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        SecGrd.SendToTable
    End Sub
    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SecGrd.SendToWord(False)
    End Sub
    ''' <summary>
    ''' Recomputes the offset and elevation extents over the checked rows only.
    ''' </summary>
    Private Sub CalcRange()
        If SecGrd.RowCount > 0 Then
            ' If no row is checked these keep their start values, and so do the elevations shown
            ' in ElvRng.
            MaxLft = Double.MaxValue        'set to high initial value
            MaxRgt = Double.MinValue        'set to low initial value
            Dim MinElv As Double = Double.MaxValue                                             'and the min elevation
            Dim MaxElv As Double = Double.MinValue                                             'and the max elevation
            For Idx As Integer = 0 To SecGrd.RowCount - 1                               'loop thru the grid
                If SecGrd.Item(0, Idx).Value = True Then                                'column enabled for update
                    MaxLft = Math.Min(MaxLft, SecGrd.Item(3, Idx).Value)                'record most negative offset
                    MaxRgt = Math.Max(MaxRgt, SecGrd.Item(4, Idx).Value)                'record most positive offset
                    MinElv = Math.Min(MinElv, SecGrd.Item(5, Idx).Value)                'min elevation
                    MaxElv = Math.Max(MaxElv, SecGrd.Item(6, Idx).Value)                'max elevation
                End If
            Next
            ' Shown as "min>max", for example "101.25>118.40".
            ElvRng.Text = Format(MinElv, "0.00") & ">" & Format(MaxElv, "0.00")
            HorInt_Validated(Nothing, Nothing)                                      'update the grid left and right
        End If
    End Sub
End Class
