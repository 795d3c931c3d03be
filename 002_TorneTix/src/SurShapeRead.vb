' A form that builds a TIN surface from a shape file. Choosing a file fills in the extents, the
' record count and the attribute field list. Accepting reads each point, or each polyline vertex,
' sets its elevation from the chosen field, then builds and saves the surface. The drawing's
' coordinate code is read at load and the file's code at selection; when both exist and differ,
' the points and the preview extents are transformed from the file's system to the drawing's.
' FldDic lets the field list show each field's type, length and decimals.
Imports DotNetSupp
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Public Class SurShapeRead
    ''' <summary>
    ''' Coordinate code of the drawing, set at load; while it is empty no transformation takes
    ''' place.
    ''' </summary>
    Dim DwgCod As String = ""
    ''' <summary>
    ''' Coordinate code found for the selected shape file; it is looked up only when DwgCod is
    ''' valid.
    ''' </summary>
    Dim FilCod As String = ""
    ''' <summary>
    ''' Field definitions keyed by field name, rebuilt on each file selection; a repeated name would
    ''' make Add throw.
    ''' </summary>
    Dim FldDic As New Dictionary(Of String, GenDataTable.DataField)
    ''' <summary>
    ''' Key handed to the help viewer.
    ''' </summary>
    Dim ObjKey As String = "SurShpRed"

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' A blank surface name stops here with a message and leaves the form open.
        If GenStrings.IsValid(SurNam.Text) Then
            Dim Pnts As New List(Of Point3d)
            Using Shp As New ShapeFile
                Shp.EchoCmds = False
                Shp.Open(ShpFil.Text)
                Dim MilSta As Date = Now
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Collecting Shape Points ... ", False)
                GenSystem.DoEvents()
                Dim CntPnt As Integer = Shp.Count
                ' Only point and polyline files yield points; for any other type Pnts stays empty,
                ' so no surface is built but the form still closes.
                If Shp.FileType = ShapeSupport.ShapeType.Point Then
                    For I As Integer = 0 To CntPnt - 1
                        Dim ShpPnt As Point3d = Shp.ReadPoint(I)
                        Dim ShpDat As Dictionary(Of String, String) = Shp.ReadData(I)
                        ' Records without the chosen field are skipped, and the field value
                        ' replaces the shape's own Z, so (100, 200, 0) with a value of 35.5
                        ' becomes (100, 200, 35.5).
                        If ShpDat.ContainsKey(FldLst.Text) Then
                            Dim ShpVal As Double = GenStrings.ToDouble(ShpDat.Item(FldLst.Text))
                            ShpPnt = New Point3d(ShpPnt.X, ShpPnt.Y, ShpVal)
                            Pnts.Add(ShpPnt)
                        End If
                    Next
                ElseIf Shp.FileType = ShapeSupport.ShapeType.Polyline Then
                    For I As Integer = 0 To CntPnt - 1
                        Dim ShpPnt As List(Of List(Of Point3d)) = Shp.ReadPoints(I)
                        Dim ShpDat As Dictionary(Of String, String) = Shp.ReadData(I)
                        If ShpDat.ContainsKey(FldLst.Text) Then
                            Dim ShpVal As Double = GenStrings.ToDouble(ShpDat.Item(FldLst.Text))
                            ' Every vertex of every part gets the record's single value, so each
                            ' polyline adds all its vertices at one height.
                            For Each PrtLst As List(Of Point3d) In ShpPnt
                                For Each ShpPtn As Point3d In PrtLst
                                    ShpPtn = New Point3d(ShpPtn.X, ShpPtn.Y, ShpVal)
                                    Pnts.Add(ShpPtn)
                                Next
                            Next
                        End If
                    Next
                End If
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Collecting Shape Points (" & Pnts.Count.ToString("N0") & ") Points ... " & Now.Subtract(MilSta).TotalSeconds.ToString("0.000 Seconds"), True)
                GenSystem.DoEvents()
            End Using
            If 0 < Pnts.Count Then
                ' Duplicate points are removed before transformation and triangulation.
                SupExtPoint3d.PurgeDups(Pnts, False)
                ' The codes are compared without regard to case, and points are transformed only
                ' when both codes are known and differ.
                If GenStrings.IsValid(FilCod) AndAlso GenStrings.IsValid(DwgCod) AndAlso FilCod.ToUpper.Equals(DwgCod.ToUpper) = False Then
                    Pnts = Project.TransformPoints(FilCod, DwgCod, Pnts)
                End If
                Dim MilSta As Date = Now
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Creating TinSurface (" & Pnts.Count.ToString("N0") & ") Points ... ", False)
                GenSystem.DoEvents()
                ' The points are set, the surface is built, saved under the entered name and
                ' drawn, and the transaction is committed only after all of these steps.
                Using DwgTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim Sur As New TinSurface
                    Sur.Name = Me.SurNam.Text
                    Sur.Description = Me.SurDes.Text
                    Sur.SetPoints(Pnts)
                    Sur.Build(True)
                    Sur.SaveTin(Me.SurNam.Text)
                    Sur.DoDrawables()
                    Sur = Nothing
                    DwgTrn.Commit()
                End Using
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Creating TinSurface (" & Pnts.Count.ToString("N0") & ") Points ... " & Now.Subtract(MilSta).TotalSeconds.ToString("0.000 Seconds"), True)
                GenSystem.DoEvents()
            End If
            ' The form closes whether or not any points were found.
            Me.Close()
            Exit Sub
        Else
            MsgBox("Surface Name Cannot Be Blank", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub ExtSho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtSho.Click
        ' The text boxes are converted to Double implicitly, so they must hold numbers, as the
        ' file selection writes them.
        Dim MinPnt As New Point3d(MinEas.Text, MinNor.Text, 0)
        Dim MaxPnt As New Point3d(MaxEas.Text, MaxNor.Text, 0)
        Dim Extnts As New Extents3d(MinPnt, MaxPnt)
        ' MinPnt and MaxPnt are replaced with the transformed corners, so the outline drawn below
        ' matches the zoom window.
        If GenStrings.IsValid(FilCod) AndAlso GenStrings.IsValid(DwgCod) AndAlso FilCod.ToUpper.Equals(DwgCod.ToUpper) = False Then
            Extnts = Project.TransformExtents(FilCod, DwgCod, Extnts)
            MinPnt = Extnts.MinPoint
            MaxPnt = Extnts.MaxPoint
        End If
        SupExtEditor.ZoomWindow(SupExtEditor.ActEdt, Extnts.MinPoint, Extnts.MaxPoint, 0.05)
        ' Four temporary vectors trace the rectangle: up the minimum-X side, across the top, down
        ' the maximum-X side and back along the bottom.
        SupExtEditor.GrDraw(New Point3d(MinPnt.X, MinPnt.Y, 0), New Point3d(MinPnt.X, MaxPnt.Y, 0), 1, True)
        SupExtEditor.GrDraw(New Point3d(MinPnt.X, MaxPnt.Y, 0), New Point3d(MaxPnt.X, MaxPnt.Y, 0), 1, True)
        SupExtEditor.GrDraw(New Point3d(MaxPnt.X, MaxPnt.Y, 0), New Point3d(MaxPnt.X, MinPnt.Y, 0), 1, True)
        SupExtEditor.GrDraw(New Point3d(MaxPnt.X, MinPnt.Y, 0), New Point3d(MinPnt.X, MinPnt.Y, 0), 1, True)
        SupExtEditor.ActEdt.UpdateScreen()
    End Sub

    Private Sub FldLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FldLst.SelectedIndexChanged
        ' A name that is not in the dictionary leaves the previous details on show.
        If FldDic.ContainsKey(FldLst.Text) = False Then Exit Sub
        Dim ShpFld As GenDataTable.DataField = FldDic.Item(FldLst.Text)
        ' Single-letter type codes are mapped to words; an unlisted code leaves the previous type
        ' text unchanged.
        Select Case ShpFld.FldTyp
            Case "C"
                FldTyp.Text = "Character"
            Case "D"
                FldTyp.Text = "Date"
            Case "F"
                FldTyp.Text = "Floating"
            Case "L"
                FldTyp.Text = "Logical"
            Case "M"
                FldTyp.Text = "Memo"
            Case "N"
                FldTyp.Text = "Numeric"
        End Select
        FldLen.Text = ShpFld.FldLen
        FldDec.Text = ShpFld.FldDec
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then
            GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If
        ' The title gets its prefix only when no debugger is attached.
        If System.Diagnostics.Debugger.IsAttached = False Then
            Me.Text = "MapWorks " & Me.Text
        End If
        ' The drawing code and its description are read inside a transaction and appended to the
        ' title when the code is valid.
        Using DwgTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            DwgCod = Project.DwgCodeGet
            If GenStrings.IsValid(DwgCod) Then
                Project.SystemDetails(DwgCod)
                Dim PrjRec As Project.PrjDatRec = Project.SystemDetails(DwgCod)
                Me.Text += (" - " & Project.DisplayDescription(PrjRec))
            End If
            DwgTrn.Commit()
        End Using
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub ShpSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShpSel.Click
        Using DgOpn As New OpenFileDialog
            DgOpn.Filter = "ESRI Files (*.shp)|*.shp"
            DgOpn.Title = "Select Shape File"
            If DgOpn.ShowDialog = Windows.Forms.DialogResult.OK Then
                ShpFil.Text = DgOpn.FileName
                Using Shp As New ShapeFile
                    Shp.Open(ShpFil.Text)
                    ' Extents, count and fields are loaded only for point or polyline files; for
                    ' other types the earlier values and the Accept state remain, though ShpFil
                    ' and SurNam are still updated.
                    If Shp.FileType = ShapeSupport.ShapeType.Point OrElse Shp.FileType = ShapeSupport.ShapeType.Polyline Then
                        DatLyo.SuspendLayout()
                        Me.PntCnt.Text = Shp.Count
                        Me.MinNor.Text = Shp.Extents.MinPoint.Y.ToString("0.00")
                        Me.MinEas.Text = Shp.Extents.MinPoint.X.ToString("0.00")
                        Me.MaxNor.Text = Shp.Extents.MaxPoint.Y.ToString("0.00")
                        Me.MaxEas.Text = Shp.Extents.MaxPoint.X.ToString("0.00")
                        DatLyo.ResumeLayout()
                        ' The list and the dictionary are cleared together so they hold the same
                        ' names.
                        FldLst.Items.Clear()
                        FldDic.Clear()
                        For Each ShpFld As GenDataTable.DataField In Shp.FieldList
                            FldDic.Add(ShpFld.FldNam, ShpFld)
                            FldLst.Items.Add(ShpFld.FldNam)
                        Next
                        If 0 < FldLst.Items.Count Then
                            ' Setting index 0 raises SelectedIndexChanged, which fills in the
                            ' type, length and decimals of the first field.
                            FldLst.SelectedIndex = 0
                            Accept.Enabled() = True
                        End If
                    End If
                End Using
                ' When the drawing has no code, FilCod keeps its earlier value, which is harmless
                ' because no transformation runs without DwgCod.
                If GenStrings.IsValid(DwgCod) Then
                    FilCod = Project.FindProjection(ShpFil.Text)
                End If
                ' The default surface name is the file name without its extension, so contours.shp
                ' gives contours.
                SurNam.Text = IO.Path.GetFileNameWithoutExtension(ShpFil.Text)
            End If
        End Using
    End Sub
End Class
