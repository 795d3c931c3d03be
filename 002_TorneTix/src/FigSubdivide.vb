' Subdivides four-vertex polylines into a grid, drawn in model space either as interior division
' lines or as one polyline per cell. In polyline mode the figures are gathered by SelObj_Click
' into OidLst; in pick mode each picked interior point runs the BOUNDARY command, and the
' temporary boundary it creates is processed and then erased. Both modes pass each candidate to
' BndProcess, which returns False for anything that is not a four-vertex polyline; those failures
' are reported in a single message at the end. Dialog settings are read from the registry on load
' and written back under ObjKey on an OK close.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class FigSubdivide

    ''' <summary>
    ''' Holds the ids from the last successful selection and is replaced as a whole each time; it
    ''' stays empty until the user selects, so Accept in polyline mode then processes nothing.
    ''' </summary>
    Private OidLst As New List(Of ObjectId)
    ''' <summary>
    ''' Serves as both the registry subkey for the saved settings and the help topic key.
    ''' </summary>
    Private ObjKey As String = "FigSubDiv"

    '-------------------------------------------------------------------------------

    Private Sub Accept_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles Accept.Click

        ' Set when any figure is rejected by BndProcess, so the user gets one warning after all
        ' figures instead of one per figure.
        Dim VldPls As Boolean = False

        If BndPln.Checked = True Then
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", OidLst.Count)

            For Each ObjOid As ObjectId In OidLst
                ' The progress bar is bumped for every id, including rejected ones, so it reaches
                ' the count given to ProgressInit.
                If Not BndProcess(ObjOid) Then VldPls = True
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            Next

            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
        Else

            '--------------------------------------------------------------------------------------

            Dim CmdEcho As Integer = CInt(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("CMDECHO"))
            ' Command echo is turned off so the scripted BOUNDARY runs quietly, and the Finally
            ' below restores the saved value even if an exception escapes the loop. The form is
            ' hidden so the user can pick in the drawing.
            Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("CMDECHO", 0)
            Me.Hide()

            Try
            Dim KeepGoing As Boolean = True

            ' Keeps prompting until the point prompt returns any status other than OK, such as
            ' Escape or an empty Enter.
            While KeepGoing = True
                Dim PtsOpt As New PromptPointOptions(vbCrLf & "DS> Interior Point:")
                Dim PtsRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PtsOpt)

                If PtsRes.Status = PromptStatus.OK Then
                    ' The last object id is recorded before the command runs; if BOUNDARY creates
                    ' nothing, the id afterwards is unchanged and the comparison below skips the
                    ' point.
                    Dim LstOid As ObjectId = SupExtDatabase.LastObjectId(SupExtDatabase.ActDbs)
                    Dim Location As Point2d = New Point2d(PtsRes.Value.X, PtsRes.Value.Y)
                    Dim RbfRes As ResultBuffer = New ResultBuffer

                    Try
                        ' The buffer holds the command name, the picked point and a closing entry,
                        ' in the order the command consumes them.
                        RbfRes.Add(New TypedValue(5005, "_-BOUNDARY"))
                        RbfRes.Add(New TypedValue(5002, Location))
                        RbfRes.Add(New TypedValue(5005, ""))
                        SupExtEditor.RunCommand(RbfRes)
                    Finally
                        If RbfRes IsNot Nothing Then CType(RbfRes, IDisposable).Dispose()
                    End Try

                    Dim NewOid As ObjectId = SupExtDatabase.LastObjectId(SupExtDatabase.ActDbs)

                    If NewOid > LstOid Then
                        Dim Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                        Try
                            ' The new boundary is opened for write so that RemoveInline can change
                            ' it before BndProcess applies its four-vertex test.
                            Dim Ent As Entity = NewOid.GetObject(OpenMode.ForWrite)

                            If TypeOf Ent Is Polyline Then
                                Dim Ply As Polyline = CType(Ent, Polyline)
                                Call SupExtPolyline.RemoveInline(Ply)
                                ' BndProcess starts its own transaction nested inside Trans, so it
                                ' sees the polyline as RemoveInline left it.
                                If Not BndProcess(NewOid) Then VldPls = True
                            End If

                            Trans.Commit()
                        Finally
                            If Trans IsNot Nothing Then CType(Trans, IDisposable).Dispose()
                        End Try

                        ' The temporary boundary is erased after Trans is committed, whether or
                        ' not it was a polyline and whether or not it was accepted, so only the
                        ' generated grid remains.
                        Call SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, NewOid)
                    End If
                Else
                    KeepGoing = False
                End If
            End While
            Finally
            Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("CMDECHO", CmdEcho)
            End Try
        End If

        If VldPls = True Then
            Call MsgBox("One or more polygons contained more or less" & vbCrLf &
                        "than four points and were not processed.")
        End If

        Me.Close()

    End Sub

    '-------------------------------------------------------------------------------

    Private Sub BndOptChanged(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles BndPln.CheckedChanged, BndPik.CheckedChanged

        ' The selection button and its count label are usable only in polyline mode; pick mode
        ' prompts for points after Accept instead.
        SelObj.Enabled = BndPln.Checked
        SelInf.Enabled = BndPln.Checked

    End Sub

    '-------------------------------------------------------------------------------

    Private Function BndProcess(ByVal ObjOid As ObjectId) As Boolean

        ' Defaults to success and becomes False only in the rejection branch; the caller treats
        ' False as a figure without four points.
        BndProcess = True

        Using ObjTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' Generated entities go into model space within this transaction, so they are kept
            ' only by the Commit at the end.
            Dim BlkTblRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            Dim Pline As Polyline = TryCast(ObjOid.GetObject(OpenMode.ForRead), Polyline)

            ' TryCast gives Nothing for entities other than lightweight polylines, such as
            ' POLYLINE objects, which the API exposes as Polyline2d or Polyline3d. Only vertex
            ' positions are read, so bulged segments are handled as straight sides.
            If Pline IsNot Nothing AndAlso Pline.NumberOfVertices = 4 Then
                Dim SpcColA As Double
                Dim ColCnt As Int16
                Dim SpcRowA As Double
                Dim SpcRowB As Double
                Dim RowCnt As Int16
                Dim SpcColB As Double
                Dim Pnt1 As Point3d
                Dim Pnt2 As Point3d
                Dim Pnt3 As Point3d
                Dim Pnt4 As Point3d

                ' Bounding-box orientation picks the vertex nearest each box corner, whatever the
                ' vertex order. For vertices (10,0),(0,0),(0,5),(10,5) this gives Pnt1=(0,0),
                ' Pnt2=(0,5), Pnt3=(10,5) and Pnt4=(10,0).
                If NorOri.Checked Then
                    '--------------------------------------------------------------------------------------

                    Dim ObjPts As List(Of Point3d) = New List(Of Point3d)(SupExtCurve.Points(Pline))
                    Dim MaxPnt As Point3d, MinPnt As Point3d

                    SupExtMath.PntExtents(ObjPts, MinPnt, MaxPnt)
                    Pnt1 = SupExtPoint3d.ClosestTo(ObjPts, New Point3d(MinPnt.X, MinPnt.Y, 0), 0)
                    Pnt2 = SupExtPoint3d.ClosestTo(ObjPts, New Point3d(MinPnt.X, MaxPnt.Y, 0), 0)
                    Pnt3 = SupExtPoint3d.ClosestTo(ObjPts, New Point3d(MaxPnt.X, MaxPnt.Y, 0), 0)
                    Pnt4 = SupExtPoint3d.ClosestTo(ObjPts, New Point3d(MaxPnt.X, MinPnt.Y, 0), 0)

                    '--------------------------------------------------------------------------------------
                Else
                    ' Otherwise the vertex order sets the corners: sides Pnt1-Pnt2 and Pnt4-Pnt3
                    ' are split into rows, and sides Pnt1-Pnt4 and Pnt2-Pnt3 into columns.
                    Pnt1 = Pline.GetPoint3dAt(0)
                    Pnt2 = Pline.GetPoint3dAt(1)
                    Pnt3 = Pline.GetPoint3dAt(2)
                    Pnt4 = Pline.GetPoint3dAt(3)
                End If

                ColCnt = CShort(NumCol.Text)
                RowCnt = CShort(NumRow.Text)
                SpcColB = SupExtMath.Distance(Pnt2, Pnt3, False) / ColCnt
                SpcColA = SupExtMath.Distance(Pnt1, Pnt4, False) / ColCnt
                SpcRowA = SupExtMath.Distance(Pnt1, Pnt2, False) / RowCnt
                SpcRowB = SupExtMath.Distance(Pnt4, Pnt3, False) / RowCnt

                ' Line mode draws only the ColCnt-1 and RowCnt-1 interior lines and leaves the
                ' outline alone; a 4 by 4 grid adds 3 plus 3, or 6, lines.
                If GenLin.Checked = True Then
                    '--------------------------------------------------------------------------------------

                    Dim CurSeg As Segment = New Segment

                    For Col As Integer = 1 To (ColCnt - 1)
                        ' Each column line joins the points at the same fraction along the
                        ' Pnt1-Pnt4 and Pnt2-Pnt3 sides.
                        CurSeg.BegPnt = SupExtMath.PntPolar(Pnt1, SupExtMath.Azimuth(Pnt1, Pnt4), SpcColA * Col, Double.MinValue)
                        CurSeg.EndPnt = SupExtMath.PntPolar(Pnt2, SupExtMath.Azimuth(Pnt2, Pnt3), SpcColB * Col, Double.MinValue)

                        Call SupExtBlockRec.AddLine(BlkTblRec, CurSeg.BegPnt, CurSeg.EndPnt)
                    Next

                    For Row As Integer = 1 To (RowCnt - 1)
                        CurSeg.BegPnt = SupExtMath.PntPolar(Pnt1, SupExtMath.Azimuth(Pnt1, Pnt2), SpcRowA * Row, Double.MinValue)
                        CurSeg.EndPnt = SupExtMath.PntPolar(Pnt4, SupExtMath.Azimuth(Pnt4, Pnt3), SpcRowB * Row, Double.MinValue)

                        Call SupExtBlockRec.AddLine(BlkTblRec, CurSeg.BegPnt, CurSeg.EndPnt)
                    Next

                    '--------------------------------------------------------------------------------------
                Else
                    '--------------------------------------------------------------------------------------

                    Dim IntPts(1) As Point3d
                    ' For the current row, IntPts and EndPts hold the ends of its lower and upper
                    ' row lines, on the Pnt1-Pnt2 and Pnt4-Pnt3 sides. SegPts and PltPts hold the
                    ' ends of the cell's two column lines, on the Pnt1-Pnt4 and Pnt2-Pnt3 sides.
                    Dim EndPts(1) As Point3d
                    Dim PltPts(1) As Point3d
                    Dim SegPts(1) As Point3d
                    Dim PolPts As List(Of Point3d) = New List(Of Point3d)
                    Dim CurPnt As Point3d

                    ' Four placeholder entries are added up front so that the cell loop can assign
                    ' corners by index; the same list is filled again for every cell.
                    For Sky As Integer = 0 To 3
                        PolPts.Add(CurPnt)
                    Next

                    ' Cell mode adds RowCnt times ColCnt polylines; a 4 by 4 grid gives 16.
                    For Row As Integer = 0 To (RowCnt - 1)
                        IntPts(0) = SupExtMath.PntPolar(Pnt1, SupExtMath.Azimuth(Pnt1, Pnt2), SpcRowA * Row, Double.MinValue)
                        EndPts(0) = SupExtMath.PntPolar(Pnt4, SupExtMath.Azimuth(Pnt4, Pnt3), SpcRowB * Row, Double.MinValue)
                        IntPts(1) = SupExtMath.PntPolar(Pnt1, SupExtMath.Azimuth(Pnt1, Pnt2), SpcRowA * (Row + 1), Double.MinValue)
                        EndPts(1) = SupExtMath.PntPolar(Pnt4, SupExtMath.Azimuth(Pnt4, Pnt3), SpcRowB * (Row + 1), Double.MinValue)

                        For Col As Integer = 0 To (ColCnt - 1)
                            SegPts(0) = SupExtMath.PntPolar(Pnt1, SupExtMath.Azimuth(Pnt1, Pnt4), SpcColA * Col, Double.MinValue)
                            PltPts(0) = SupExtMath.PntPolar(Pnt2, SupExtMath.Azimuth(Pnt2, Pnt3), SpcColB * Col, Double.MinValue)
                            SegPts(1) = SupExtMath.PntPolar(Pnt1, SupExtMath.Azimuth(Pnt1, Pnt4), SpcColA * (Col + 1), Double.MinValue)
                            PltPts(1) = SupExtMath.PntPolar(Pnt2, SupExtMath.Azimuth(Pnt2, Pnt3), SpcColB * (Col + 1), Double.MinValue)

                            ' Each corner comes from PntIntDirDir on one row line and one column
                            ' line, taken in the order (row,col), (row,col+1), (row+1,col+1),
                            ' (row+1,col), so the vertices go around the cell rather than across
                            ' it.
                            Call SupExtMath.PntIntDirDir(IntPts(0), EndPts(0), SegPts(0), PltPts(0), CurPnt)
                            PolPts(0) = CurPnt
                            Call SupExtMath.PntIntDirDir(IntPts(0), EndPts(0), SegPts(1), PltPts(1), CurPnt)
                            PolPts(1) = CurPnt
                            Call SupExtMath.PntIntDirDir(IntPts(1), EndPts(1), SegPts(1), PltPts(1), CurPnt)
                            PolPts(2) = CurPnt
                            Call SupExtMath.PntIntDirDir(IntPts(1), EndPts(1), SegPts(0), PltPts(0), CurPnt)
                            PolPts(3) = CurPnt

                            Call SupExtBlockRec.AddLwPolyline(BlkTblRec, PolPts, Nothing)
                        Next
                    Next

                    '--------------------------------------------------------------------------------------
                End If
            Else
                BndProcess = False
            End If

            ' The commit runs for rejected figures too; in that case nothing was added, so it only
            ' ends the transaction.
            ObjTrn.Commit()
        End Using

    End Function

    '-------------------------------------------------------------------------------

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    '-------------------------------------------------------------------------------

    Private Sub MainForm_FormClosing(ByVal sender As System.Object, _
                                     ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Settings are saved only when the dialog closes with an OK result, so closing it any
        ' other way keeps the previously stored values.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            Call GenRegistry.RegPutValue("MapWorks", ObjKey, "NumRow", NumRow.Text)
            Call GenRegistry.RegPutValue("MapWorks", ObjKey, "NumCol", NumCol.Text)
            Call GenRegistry.RegPutValue("MapWorks", ObjKey, "BndPln", BndPln.Checked)
            Call GenRegistry.RegPutValue("MapWorks", ObjKey, "BndPik", BndPik.Checked)
            Call GenRegistry.RegPutValue("MapWorks", ObjKey, "GenLin", GenLin.Checked)
            Call GenRegistry.RegPutValue("MapWorks", ObjKey, "GenPln", GenPln.Checked)
            Call GenRegistry.RegPutValue("MapWorks", ObjKey, "NorOri", NorOri.Checked)
        End If

    End Sub

    '-------------------------------------------------------------------------------

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then GenForms.SetDark(Me, AppSupport.AppUseBlu)

        If Not Debugger.IsAttached Then
            Me.Text = "MapWorks " & Me.Text
        End If

        ' When nothing is stored yet, the defaults are a 4 by 4 grid, polyline selection mode,
        ' line output and bounding-box orientation.
        NumRow.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "NumRow", "4")
        NumCol.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "NumCol", "4")

        BndPln.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "BndPln", True)
        BndPik.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "BndPik", False)

        GenLin.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "GenLin", True)
        GenPln.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "GenPln", False)

        NorOri.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "NorOri", True)
    End Sub

    '-------------------------------------------------------------------------------

    Private Sub SelObj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelObj.Click

        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")

        Dim FilLst As New List(Of TypedValue)
        Dim SelFlt As SelectionFilter
        Dim SelRes As PromptSelectionResult

        ' The filter admits several curve types, but BndProcess accepts only four-vertex
        ' lightweight polylines, so the other types end up counted as rejected.
        FilLst.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        SelFlt = New SelectionFilter(FilLst.ToArray)
        SelRes = SupExtEditor.ActEdt.GetSelection(SelFlt)

        If SelRes.Status = PromptStatus.OK Then
            ' A cancelled or empty selection leaves the previous OidLst and label unchanged.
            OidLst = New List(Of ObjectId)(SelRes.Value.GetObjectIds)
            SelInf.Text = "(" & Format(OidLst.Count) & ") Objects Selected"
        End If

    End Sub

    '-------------------------------------------------------------------------------

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

    End Sub

End Class
