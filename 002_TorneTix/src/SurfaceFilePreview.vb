Imports System.IO
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

''' <summary>
''' Reads a grid or TIN surface file for the surface dialogs and lists its header as Field/Value
''' rows: the file, its type, the coordinate system code, the size and the extents.
''' </summary>
Friend Module SurfaceFileInfo

    ''' <summary>
    ''' Reads FilNam as a grid (GrdImportFilters) or a TIN (TinImportFilters). Returns "GRID", "TIN"
    ''' or "" when the file is of neither kind or cannot be read. MinPnt and MaxPnt get its extents.
    ''' </summary>
    Friend Function ReadSurface(ByVal FilNam As String, ByVal HdrOnl As Boolean,
                                ByRef GrdHed As GridSupport.GridHeader, ByRef GrdDat As Double(,),
                                ByRef TinHed As TinSupport.OldHeader, ByRef TinPts() As Point3d,
                                ByRef TinLnk() As TinSupport.TinTriangle, ByRef TinEdg() As TinSupport.TinEdge,
                                ByRef MinPnt As Point3d, ByRef MaxPnt As Point3d) As String
        Dim FilExt As String = Path.GetExtension(FilNam)
        If GenSystem.ExtContains(GridSupport.GrdImportFilters, FilExt) AndAlso
           ComSurFileIO.ReadGridFile(FilNam, GrdHed, GrdDat, HdrOnl) Then
            MinPnt = New Point3d(GrdHed.EasMin, GrdHed.NorMin, GrdHed.ElvMin)
            MaxPnt = New Point3d(GrdHed.EasMax, GrdHed.NorMax, GrdHed.ElvMax)
            Return "GRID"
        End If
        If GenSystem.ExtContains(TinSupport.TinImportFilters, FilExt) AndAlso
           ComSurFileIO.ReadTinFile(FilNam, TinHed, TinEdg, TinLnk, TinPts, HdrOnl) Then
            MinPnt = New Point3d(TinHed.EasMin, TinHed.NorMin, TinHed.ElvMin)
            MaxPnt = New Point3d(TinHed.EasMax, TinHed.NorMax, TinHed.ElvMax)
            Return "TIN"
        End If
        Return ""
    End Function

    ''' <summary>
    ''' The coordinate system name of a header's project code (an EPSG number); "" for none.
    ''' </summary>
    Friend Function SystemName(ByVal PrjCod As Integer) As String
        If PrjCod <= 0 Then Return ""
        Return Project.FindAliasFromEpsg(PrjCod)
    End Function

    ''' <summary>
    ''' Fills the Field/Value grid with the header of the surface just read.
    ''' </summary>
    Friend Sub ListSurface(ByVal ResGrd As DataGridView, ByVal FilNam As String, ByVal SurTyp As String,
                           ByVal GrdHed As GridSupport.GridHeader, ByVal TinHed As TinSupport.OldHeader,
                           ByVal MinPnt As Point3d, ByVal MaxPnt As Point3d)
        ResGrd.Rows.Clear()
        ResGrd.Rows.Add("File", Path.GetFileName(FilNam))
        ResGrd.Rows.Add("Format", ComSurFileIO.SurImpFmtDesc(Path.GetExtension(FilNam)))
        If SurTyp = "GRID" Then
            ResGrd.Rows.Add("Type", "Grid")
            ResGrd.Rows.Add("Description", GrdHed.DesStr)
            ResGrd.Rows.Add("Coordinate System", SystemName(GrdHed.PrjCod))
            ResGrd.Rows.Add("Rows", GrdHed.NumRow)
            ResGrd.Rows.Add("Columns", GrdHed.NumCol)
            ResGrd.Rows.Add("Cell Width", GrdHed.CelWid.ToString("0.0000"))
            ResGrd.Rows.Add("Cell Height", GrdHed.CelHgt.ToString("0.0000"))
            ResGrd.Rows.Add("Null Value", GrdHed.NulVal.ToString("0.0000"))
        Else
            ResGrd.Rows.Add("Type", "Triangulation")
            ResGrd.Rows.Add("Description", TinHed.DesStr)
            ResGrd.Rows.Add("Coordinate System", SystemName(TinHed.PrjCod))
            ResGrd.Rows.Add("Points", TinHed.NumPts)
            ResGrd.Rows.Add("Triangles", TinHed.NumTri)
            ResGrd.Rows.Add("Edges", TinHed.NumEdg)
        End If
        ResGrd.Rows.Add("Min Northing", MinPnt.Y.ToString("0.0000"))
        ResGrd.Rows.Add("Min Easting", MinPnt.X.ToString("0.0000"))
        ResGrd.Rows.Add("Max Northing", MaxPnt.Y.ToString("0.0000"))
        ResGrd.Rows.Add("Max Easting", MaxPnt.X.ToString("0.0000"))
        ResGrd.Rows.Add("Min Elevation", MinPnt.Z.ToString("0.0000"))
        ResGrd.Rows.Add("Max Elevation", MaxPnt.Z.ToString("0.0000"))
    End Sub

End Module

Partial Public Class SurReview

    ''' <summary>
    ''' Reads the selected file (only its header when HdrOnl is checked), marks its type and lists
    ''' its header; the extent buttons then work on it.
    ''' </summary>
    Private Sub Preview(ByVal LngFil As String)
        Cursor = Cursors.WaitCursor
        Try
            Dim SurTyp As String = SurfaceFileInfo.ReadSurface(LngFil, HdrOnl.Checked, GrdHed, GrdDat, TinHed, TinPts, TinLnk, TinEdg, MinPnt, MaxPnt)
            If SurTyp = "" Then
                ResGrd.Rows.Clear()
                ResGrd.Rows.Add("File", Path.GetFileName(LngFil))
                ResGrd.Rows.Add("Status", "Not Readable")
                Exit Sub
            End If
            CurFil = LngFil
            TypGrd.Checked = (SurTyp = "GRID")
            TypTin.Checked = (SurTyp = "TIN")
            SurfaceFileInfo.ListSurface(ResGrd, LngFil, SurTyp, GrdHed, TinHed, MinPnt, MaxPnt)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

End Class

Partial Public Class SurPlotAll

    ''' <summary>
    ''' Picks the grid or TIN file to plot, reads it, marks its type, takes its coordinate system as
    ''' the file system and lists its header.
    ''' </summary>
    Private Sub FilSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Using FilDlg As New OpenFileDialog
            Dim FltLst As New List(Of String)
            FltLst.AddRange(GridSupport.GrdImportFilters)
            FltLst.AddRange(TinSupport.TinImportFilters)
            FltLst.Sort()
            FilDlg.Filter = GenSystem.ExtFilters(FltLst)
            FilDlg.Title = "Select Surface File"
            If FilDlg.ShowDialog <> DialogResult.OK Then Exit Sub
            Cursor = Cursors.WaitCursor
            Try
                Dim SurTyp As String = SurfaceFileInfo.ReadSurface(FilDlg.FileName, False, GrdHed, GrdDat, TinHed, TinPts, TinLnk, TinEdg, MinPnt, MaxPnt)
                If SurTyp = "" Then
                    MsgBox("Unable to read " & Path.GetFileName(FilDlg.FileName), MsgBoxStyle.Exclamation, Text)
                    Exit Sub
                End If
                FilLbl.Text = FilDlg.FileName
                TypGrd.Checked = (SurTyp = "GRID")
                TypTin.Checked = (SurTyp = "TIN")
                FilCod = SurfaceFileInfo.SystemName(If(SurTyp = "GRID", GrdHed.PrjCod, TinHed.PrjCod))
                FilSys.Enabled = GenStrings.IsValid(FilCod)
                If FilSys.Enabled AndAlso SrcTxt.Enabled AndAlso Not GenStrings.IsValid(SrcTxt.Text) Then SrcTxt.Text = FilCod
                SurfaceFileInfo.ListSurface(ResGrd, FilDlg.FileName, SurTyp, GrdHed, TinHed, MinPnt, MaxPnt)
                Accept.Enabled = True
            Finally
                Cursor = Cursors.Default
            End Try
        End Using
    End Sub

End Class
