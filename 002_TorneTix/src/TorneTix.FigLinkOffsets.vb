' Edits a set of offset curves linked to one selected polyline or 3D polyline, keeping each
' offset's horizontal and vertical distance and the handle of the curve it produced in the
' figure's XData under DSMW_FEALNKOFS. FigLod_Click reads that XData into the grid, the grid
' drives a 2D preview through PreviewUpdate, and FigSav_Click erases and rebuilds the offsets in
' the drawing, then rewrites the XData. The last saved distances also go into LstOfs, which the
' registry keeps between sessions so GetLst_Click can replay them onto another figure. IsInit
' holds off preview redraws while the grid is being filled in code.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports System.Globalization

Public Class FigLinkOffsets
    ''' <summary>
    ''' Starts True so cell-change events raised while the form is built and loaded do not redraw
    ''' the preview; Load and each bulk grid fill set it False when done.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Saved distances as "h,v" pairs joined by "|", for example rows (1.5, -0.2) and (3, 0) give
    ''' "1.5,-0.2|3,0"; invariant culture keeps the decimal point stable across locales.
    ''' </summary>
    Private LstOfs As String = ""
    ''' <summary>
    ''' Set by FigLod_Click and read by FigSav_Click, which resets it to Null after a successful
    ''' save.
    ''' </summary>
    Private FigOid As ObjectId = ObjectId.Null
    Private FigPts As New List(Of Point3d)
    Private OffCol As New ObjectIdCollection
    ''' <summary>
    ''' Key under which registry values are stored; it is also passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "FigLnkOfs"

    Private Sub GetLst_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GetLst.Click
        ' An empty string means nothing was saved in this or an earlier session.
        If LstOfs.Length > 0 Then
            IsInit = True
            WrkGrd.Rows.Clear()
            Dim OfsLst As New List(Of String)(LstOfs.Split("|"c))
            For Each OfsStg As String In OfsLst
                Dim OfsSub As New List(Of String)(OfsStg.Split(","c))
                ' Recalled rows get 0 in the handle column, so saving them creates new offsets and
                ' erases nothing.
                WrkGrd.Rows.Add(Double.Parse(OfsSub(0), CultureInfo.InvariantCulture), Double.Parse(OfsSub(1), CultureInfo.InvariantCulture), 0)
            Next
            IsInit = False
            ' IsInit was True while rows were added, so the preview is redrawn once here instead
            ' of once per cell.
            PreviewUpdate()
            GenPanel.RedrawAll(PicPan)
        Else
            MsgBox("No Previous Offsets Stored")
        End If
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.FormClosingEventArgs) _
    Handles Me.FormClosing
        'STORE REGISTRY VARIABLES
        GenRegistry.RegPutValue("MapWorks", ObjKey, "AddSur", AddSur.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "FloDir", FloDir.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "LstOfs", LstOfs)

        'CLEAR SELECTED FIGURE
        DrawClear(ActEdt())
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyEventArgs) _
            Handles Me.KeyDown
        ' KeyDown reaches the form only because Load sets KeyPreview.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, _
            ByVal e As System.EventArgs) _
            Handles MyBase.Load
        If DarkTheme(ActEdt()) Then GenForms.SetDark(Me, AppUseBlu)
        ' The title prefix is applied only outside the debugger.
        If Not Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text

        'RESTORE REGISTRY VARIABLES
        AddSur.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "AddSur", True)
        FloDir.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "FloDir", "Normal")
        LstOfs = GenRegistry.RegGetValue("MapWorks", ObjKey, "LstOfs", "")

        'INITIALIZE SCREEN
        Me.KeyPreview = True
        IsInit = False
    End Sub

    Private Sub FigLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FigLod.Click
        Dim PrpEnt As PromptEntityResult
        Dim SelOne As PromptEntityOptions

        'HIDE FORM
        FormHide(ActEdt(), Me, False)

        'SELECT CURVE
        SelOne = New PromptEntityOptions(vbLf & "DS> Select Figure: ")
        SelOne.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' The True flag allows only these exact classes, not types derived from them.
        SelOne.AddAllowedClass(GetType(Polyline), True)
        SelOne.AddAllowedClass(GetType(Polyline3d), True)
        PrpEnt = ActEdt().GetEntity(SelOne)
        If PrpEnt.Status = PromptStatus.OK Then
            IsInit = True
            WrkGrd.Rows.Clear()
            FigOid = PrpEnt.ObjectId
            Dim CurDbs As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
            Using FigTrn As Transaction = CurDbs.TransactionManager.StartTransaction()
                Dim CurFig As Curve = FigOid.GetObject(OpenMode.ForRead)
                Dim DirAzm As Double
                Dim DirPnt As Point3d
                Dim XDatAyy As Array
                Dim XDatCnt As Integer
                Dim XDatIdx As Integer
                Dim XDatStg As String
                Dim XDatVat As String
                Dim OfsHlv As Double
                Dim OfsHlx As Long
                Dim OfsVlv As Double

                ' FigPts is filled here; the offsets themselves are built from CurFig in
                ' FigSav_Click.
                FigPts = SupExtEntity.Points(CurFig, 0)

                'SHOW SELECTED FIGURE
                DirPnt = CurFig.GetPointAtDist(1)
                DirAzm = Azimuth(CurFig.StartPoint, DirPnt)
                DrawPointer(ActEdt(), CurFig.StartPoint, DirAzm, 10)
                ActEdt().UpdateScreen()

                'CHECK FOR LINKED OFFSETS
                If CurFig.XData IsNot Nothing Then

                    'CHECK REGISTERED APPLICATION
                    If HasAppId(ActDbs(), "DSMW_FEALNKOFS") AndAlso CurFig.GetXDataForApplication("DSMW_FEALNKOFS") IsNot Nothing Then
                        ' Array layout: index 0 is the 1001 application name, 1 the version
                        ' string, 2 the one-letter flow direction, 3 the offset count, then three
                        ' entries per offset.
                        XDatAyy = CurFig.GetXDataForApplication("DSMW_FEALNKOFS").AsArray()

                        'CHECK IF ANY OFFSETS FOUND
                        If XDatAyy.Length > 0 Then

                            'CHECK VERSION NUMBER
                            If CType(XDatAyy(1), TypedValue).Value = "1.0" Then
                                XDatVat = CType(XDatAyy(2), TypedValue).Value
                                XDatCnt = CType(XDatAyy(3), TypedValue).Value
                                XDatIdx = 4
                                For OfsCnt As Integer = 1 To XDatCnt
                                    OfsHlv = CType(XDatAyy(XDatIdx + 0), TypedValue).Value
                                    OfsVlv = CType(XDatAyy(XDatIdx + 1), TypedValue).Value
                                    ' Handles come back as hexadecimal text, so "1A3" parses to
                                    ' 419 for the grid's handle column.
                                    XDatStg = CType(XDatAyy(XDatIdx + 2), TypedValue).Value.ToString()
                                    OfsHlx = Integer.Parse(XDatStg, NumberStyles.HexNumber)
                                    WrkGrd.Rows.Add(OfsHlv, _
                                                    OfsVlv, _
                                                    OfsHlx)
                                    ' Steps to the next horizontal, vertical, handle triple.
                                    XDatIdx += 3
                                Next
                            End If
                        End If
                    End If
                End If

                'INITIALIZE SCREEN
                IsInit = False
                ' These controls stay disabled until a figure has been loaded, since saving needs
                ' FigOid.
                AddSur.Enabled = True
                FigSav.Enabled = True
                OfsLbl.Enabled = True
                FloDir.Enabled = True
                PreviewUpdate()
                GenPanel.RedrawAll(PicPan)
            End Using
        End If

        'REDISPLAY FORM
        FormShow(ActEdt(), Me, False)
    End Sub

    Private Sub FigSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FigSav.Click
        Dim CurDbs As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim CurFig As Curve
        Dim NewCrv As Curve
        Dim NewOfs As List(Of ObjectId)
        Dim NewOff As List(Of ObjectId)
        Dim OffHlv As Double
        Dim OffVlv As Double
        Dim OldHdl As Long
        Dim OldHdx As String
        Dim OldOid As ObjectId
        Dim OffXdt As ResultBuffer

        ' The grid's last row is its empty new-entry row, so more than one row means at least one
        ' real offset; only rows 0 to RowCount-2 are processed.
        If WrkGrd.RowCount > 1 Then
            'SAVE OFFSETS
            NewOff = New List(Of ObjectId)
            Using StaTrn As Transaction = CurDbs.TransactionManager.StartTransaction
                CurFig = FigOid.GetObject(OpenMode.ForRead)
                For RowIdx As Integer = 0 To WrkGrd.RowCount - 2

                    'GET ENTRIES
                    OffHlv = CDbl(WrkGrd(0, RowIdx).Value)
                    OffVlv = CDbl(WrkGrd(1, RowIdx).Value)
                    OldHdx = CStr(WrkGrd(2, RowIdx).Value)
                    ' Rows typed in or recalled from LstOfs have an empty or zero handle and have
                    ' no old curve to erase.
                    If OldHdx.ToInteger > 0 Then

                        'GET CURRENT HANDLE
                        OldHdl = CLng(WrkGrd(2, RowIdx).Value)

                        'ERASE CURRENT OFFSET
                        OldOid = CurDbs.GetObjectId(False, New Handle(OldHdl), 0)
                        ObjectErase(CurDbs, OldOid)
                    End If

                    'CREATE NEW OFFSET
                    NewOfs = SupExtCurve.Offsets(CurFig, FloDir.Text, OffHlv, OffVlv)
                    If NewOfs.Count = 1 Then NewOff.Add(NewOfs.Item(0))
                Next
                If NewOff.Count = WrkGrd.RowCount - 1 Then StaTrn.Commit()
            End Using
            ' XData is written only when every row produced exactly one offset; otherwise the
            ' transaction above is not committed, so the old offsets and XData stay as they were.
            If NewOff.Count = WrkGrd.RowCount - 1 Then
                Using TrnSav = CurDbs.TransactionManager.StartTransaction
                    RegAppAdd(CurDbs, "DSMW_UPDATE")
                    CurFig = FigOid.GetObject(OpenMode.ForWrite)
                    OffXdt = New ResultBuffer
                    ' Setting XData replaces only the applications named in the buffer, so this
                    ' DSMW_UPDATE "FLO" entry survives the DSMW_FEALNKOFS assignment that follows.
                    OffXdt.Add(New TypedValue(1001, "DSMW_UPDATE"))
                    OffXdt.Add(New TypedValue(1000, "FLO"))
                    CurFig.XData = OffXdt
                    RegAppAdd(CurDbs, "DSMW_FEALNKOFS")
                    OffXdt = New ResultBuffer
                    OffXdt.Add(New TypedValue(1001, "DSMW_FEALNKOFS"))
                    OffXdt.Add(New TypedValue(1000, "1.0"))
                    ' Only the first letter of the flow direction is stored, for example "Normal"
                    ' becomes "N".
                    OffXdt.Add(New TypedValue(1000, FloDir.Text.Substring(0, 1)))
                    ' Group code 1070 is a 16-bit integer, the count FigLod_Click reads back at
                    ' index 3.
                    OffXdt.Add(New TypedValue(1070, NewOff.Count))
                    For RowIdx As Integer = 0 To WrkGrd.RowCount - 2
                        OffHlv = WrkGrd(0, RowIdx).Value
                        OffVlv = WrkGrd(1, RowIdx).Value
                        If Not NewOff(RowIdx).IsNull Then
                            OffXdt.Add(New TypedValue(1040, OffHlv))
                            OffXdt.Add(New TypedValue(1040, OffVlv))
                            ' Group code 1005 stores a handle; the same handle goes into the grid
                            ' so a later save in this session erases the right curve.
                            OffXdt.Add(New TypedValue(1005, NewOff(RowIdx).Handle))
                            WrkGrd(2, RowIdx).Value = NewOff(RowIdx).Handle
                        End If
                    Next
                    CurFig.XData = OffXdt
                    TrnSav.Commit()
                    ' Clearing the figure and disabling the controls forces a new selection before
                    ' the next save.
                    FigOid = ObjectId.Null
                    AddSur.Enabled = False
                    FigSav.Enabled = False
                    OfsLbl.Enabled = False
                    FloDir.Enabled = False
                    ActEdt().Regen()
                End Using
            End If
        Else
            'REMOVE OR ERASE XDAT
            Using TrnXdt = CurDbs.TransactionManager.StartTransaction
                RegAppAdd(CurDbs, "DSMW_UPDATE")
                RegAppAdd(CurDbs, "DSMW_FEALNKOFS")
                NewCrv = FigOid.GetObject(OpenMode.ForWrite)
                ' A buffer holding only the application name removes that application's XData from
                ' the curve, so these two assignments strip both entries when the grid has no
                ' offsets.
                NewCrv.XData = New ResultBuffer(New TypedValue() {New TypedValue(1001, "DSMW_UPDATE")})
                NewCrv.XData = New ResultBuffer(New TypedValue() {New TypedValue(1001, "DSMW_FEALNKOFS")})
                TrnXdt.Commit()
            End Using
        End If

        'SAVE LINKED OFFSETS
        If WrkGrd.RowCount > 1 Then
            LstOfs = ""
            For RowIdx As Integer = 0 To WrkGrd.RowCount - 2
                ' The separator goes in only before the second and later pairs.
                LstOfs &= IIf(LstOfs.Length > 0, "|", "")
                LstOfs &= CDbl(WrkGrd(0, RowIdx).Value).ToString(CultureInfo.InvariantCulture) & "," & _
                          CDbl(WrkGrd(1, RowIdx).Value).ToString(CultureInfo.InvariantCulture)
            Next
        End If

        'REFRESH SCREEN
        ActEdt().UpdateScreen()
    End Sub

    Private Sub PicPan_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicPan.Paint
        ' With no offsets nothing is resized or redrawn.
        If WrkGrd.RowCount > 1 Then
            GenPanel.ResizeAll(PicPan)
            GenPanel.RedrawAll(PicPan)
        End If
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt(), ObjKey)
    End Sub

    Private Sub WrkGrd_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles WrkGrd.CellEnter
        ' Entering the handle column tabs on to the next cell, so handles cannot be typed by hand.
        If e.ColumnIndex = 2 Then SendKeys.Send("{tab}")
    End Sub

    Private Sub WrkGrd_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles WrkGrd.CellValidating
        ' Only the distance columns are checked; a non-numeric value keeps focus in the cell until
        ' corrected.
        If e.ColumnIndex < 2 Then
            If Not IsNumeric(e.FormattedValue) Then
                MsgBox("Value Must Be Numeric", MsgBoxStyle.Exclamation, Me.Text)
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub WrkGrd_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles WrkGrd.CellValueChanged
        If Not IsInit Then
            PreviewUpdate()
            GenPanel.RedrawAll(PicPan)
        End If
    End Sub

    Private Sub WrkGrd_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles WrkGrd.DefaultValuesNeeded
        With e.Row
            ' These defaults fill the new-entry row, so a blank handle marks an offset that has
            ' not been created yet.
            .Cells("HorFld").Value = 0.0
            .Cells("VerFld").Value = 0.0
            .Cells("HndFld").Value = ""
        End With
    End Sub

    Private Sub PreviewUpdate()
        If WrkGrd.RowCount > 1 Then
            Dim Hrzval As Double
            Dim Verval As Double
            ' The extents include only the offset points, not the origin drawn below.
            Dim PrvExt As Extents2d = New Extents2d
            Dim PrvPnt As Point2d

            'GET PREVIEW
            For RowIdx As Integer = 0 To WrkGrd.RowCount - 2
                Hrzval = ToDouble(WrkGrd(0, RowIdx).Value.ToString())
                Verval = ToDouble(WrkGrd(1, RowIdx).Value.ToString())
                PrvPnt = New Point2d(Hrzval, Verval)
                PrvExt.AddPoint(PrvPnt)
            Next

            'SET PREVIEW WINDOW
            GenPanel.SetWindow(PicPan, PrvExt.MinPoint.X - 0.25, PrvExt.MinPoint.Y - 0.25, PrvExt.MaxPoint.X + 0.25, PrvExt.MaxPoint.Y + 0.25)

            'WORK WITH PREVIEW LAYERS
            GenPanel.ClearOverlays(PicPan)
            ' Marks the figure itself at the preview origin.
            GenPanel.AddOverlay(PicPan, "C|0.0|0.0|6")
            If WrkGrd.RowCount > 1 Then
                Dim CrdOne As Double
                Dim CrdTwo As Double
                Dim CrdLst As List(Of Point2d)

                'BUILD CURVE POINT LIST
                CrdLst = New List(Of Point2d)
                ' The origin is added so the profile line runs through the figure as well as the
                ' offsets.
                CrdLst.Add(New Point2d(0, 0))
                For RowIdx As Integer = 0 To WrkGrd.RowCount - 2
                    CrdOne = ToDouble(WrkGrd(0, RowIdx).Value.ToString)
                    CrdTwo = ToDouble(WrkGrd(1, RowIdx).Value.ToString)
                    CrdLst.Add(New Point2d(CrdOne, CrdTwo))
                Next
                ' After sorting, (0,0), (2,-1), (1,0.5), (1,-0.5) become (0,0), (1,-0.5), (1,0.5),
                ' (2,-1), and each neighbouring pair is joined by a line.
                CrdLst.Sort(AddressOf PrePointComp)

                'ADD CURVE
                For PtsIdx As Integer = 1 To CrdLst.Count - 1
                    GenPanel.AddOverlay(PicPan, "L|" & _
                                    CrdLst(PtsIdx - 1).X & "|" & _
                                    CrdLst(PtsIdx - 1).Y & "|" & _
                                    CrdLst(PtsIdx - 0).X & "|" & _
                                    CrdLst(PtsIdx - 0).Y)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Orders points by X, then by Y when X is equal; equal points compare as 0.
    ''' </summary>
    Private Function PrePointComp(ByVal PntOne As Point2d, ByVal PntTwo As Point2d) As Integer
        If PntOne.X = PntTwo.X AndAlso PntOne.Y = PntTwo.Y Then
            Return 0
        ElseIf PntOne.X < PntTwo.X Then
            Return -1
        ElseIf PntOne.X = PntTwo.X AndAlso PntOne.Y < PntTwo.Y Then
            Return -1
        Else
            Return 1
        End If
    End Function
End Class
