' Loads a LAS or LAZ point cloud into memory, lets the user plot chosen parts of it as AutoCAD
' points, reclassifies records by color or by elevation, and writes the edited cloud to a new LAZ
' file. TbrOpn fills CurDic with one LidarPoint per record, keyed by read order. TbrCir and TbrRec
' plot the records inside a picked circle or rectangle through PlotPoint, and OidDic and IntDic
' remember which key each drawing point stands for. PrcBtn changes the class stored in CurDic,
' then PointsUpdate moves plotted points to the layer of their new class, finding each by the key
' kept in its xdata. TbrNew erases all plotted points and clears the maps, TbrSav packs CurDic
' into a file through an extracted command-line tool, and each classification run is logged as a
' row in HisGrd.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports System.Text

Public Class SurLidarEdit
#Region " Class Definitions "
  Public Structure LidarPoint
    Public X As Double
    Public Y As Double
    Public Z As Double
    Public I As Short
    Public C As Short
    Public R As Byte
    Public G As Byte
    Public B As Byte
  End Structure
#End Region

#Region " Class Constants "
#End Region

#Region " Class Variables "
  ''' <summary>
  ''' Path of the file last opened. TbrSav compares it, ignoring case, to refuse saving over it.
  ''' </summary>
  Private CurFil As String
  ''' <summary>
  ''' Next key TbrOpn hands out. It is reset to 0 for each file, so keys run 0, 1, 2 in read order.
  ''' </summary>
  Private CurCnt As Long
  ''' <summary>
  ''' Number of drawing points PlotPoint has added since the last TbrNew. It is checked against
  ''' PntMax and shown by UpdateStats.
  ''' </summary>
  Private PltCnt As Long
  ''' <summary>
  ''' Grows with the header minimum and maximum corners of each file opened.
  ''' </summary>
  Private CurExt As Extents3d
  ''' <summary>
  ''' Raised while a plotting transaction is open and lowered after its commit.
  ''' </summary>
  Private ModAct As Boolean
  Private AppNam As String
  ''' <summary>
  ''' Maps each class code in two digits to its name. The keys double as layer names and as the
  ''' first two characters of each PrcCls item.
  ''' </summary>
  Private LayDic As New Dictionary(Of String, String)
  ''' <summary>
  ''' Holds every loaded record, keyed by read order. Classification edits it in place and TbrSav
  ''' writes it out.
  ''' </summary>
  Private CurDic As New Dictionary(Of Integer, LidarPoint)
  ''' <summary>
  ''' OidDic and IntDic map both ways between a plotted DBPoint and its record key. IntDic is
  ''' checked so that a record plotted by an earlier circle or rectangle is not plotted twice.
  ''' </summary>
  Private OidDic As New Dictionary(Of ObjectId, Integer)
  Private IntDic As New Dictionary(Of Integer, ObjectId)
  ''' <summary>
  ''' Serves both as the registry subkey for saved settings and as the help topic.
  ''' </summary>
  Private ObjKey As String = "SurLidEdt"
#End Region

#Region " Cobox Processing "
  ''' <summary>
  ''' Fills CbcRgb with a sample color for color classification. The color is either the true color
  ''' of a picked DBPoint or the pixel of a picked raster image under a second picked point.
  ''' </summary>
  Private Sub CbcPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CbcPik.Click
    SupExtEditor.ShowPrompt(SupExtEditor.ActEdt())
    Dim PamOps As New PromptEntityOptions("" & vbLf & "Select Image or Point:")
    PamOps.SetRejectMessage("" & vbLf & "DS> Selection Error !")
    PamOps.AddAllowedClass(GetType(DBPoint), True)
    PamOps.AddAllowedClass(GetType(RasterImage), True)
    Dim ResOne As PromptEntityResult = SupExtEditor.ActEdt().GetEntity(PamOps)
    If ResOne.Status = PromptStatus.OK Then
      Using CurTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        Dim CurEnt As Entity = ResOne.ObjectId.GetObject(OpenMode.ForRead)
        If TypeOf CurEnt Is DBPoint Then
          Dim PntEnt As DBPoint = ResOne.ObjectId.GetObject(OpenMode.ForRead)
          Dim ColCur As Color = SupExtEntity.TrueColor(PntEnt)
          CbcRgb.Text = CStr(ColCur.R) & "," & CStr(ColCur.G) & "," & CStr(ColCur.B)
        ElseIf TypeOf CurEnt Is RasterImage Then
          Dim PmpOne As New PromptPointOptions("" & vbCrLf & "DS> Image Point:")
          Dim RefOne As PromptPointResult = SupExtEditor.ActEdt().GetPoint(PmpOne)
          If RefOne.Status = PromptStatus.OK Then
            Dim RimEnt As RasterImage = ResOne.ObjectId.GetObject(OpenMode.ForRead)
            Dim RidEnt As RasterImageDef = RimEnt.ImageDefId.GetObject(OpenMode.ForRead)
            Dim PolPts As List(Of Point3d) = SupExtRasterRef.Corners(RimEnt)
            ' Only points inside the image's corner polygon have a pixel. For a point outside it,
            ' CbcRgb keeps its old text.
            If SupExtPoint3d.Encloses(PolPts, RefOne.Value) Then
              Dim ImgFil As String = RidEnt.SourceFileName
              ' The image is read from its source file, then the drawing location is converted to
              ' a pixel column and row for GetPixel.
              Dim ImgBmp As System.Drawing.Bitmap = DotNetSupp.GenImage.LoadByStream(ImgFil)
              Dim PtpPix As System.Drawing.Point = SupExtRasterRef.PixelCoord(RimEnt, RefOne.Value)
              Dim ColCur As Color = ImgBmp.GetPixel(PtpPix.X, PtpPix.Y)
              CbcRgb.Text = CStr(ColCur.R) & "," & CStr(ColCur.G) & "," & CStr(ColCur.B)
              ImgBmp.Dispose()
            End If
          End If
        Else
          'unsupported entity type
        End If
        ' Only reads are made here, so the commit changes nothing in the drawing.
        CurTrn.Commit()
      End Using
    End If
  End Sub
#End Region

#Region " Classification "
  ''' <summary>
  ''' Reclassifies the in-memory records whose color is near the sample in CbcRgb within tolerance
  ''' CbcTol, or whose Z lies between CbeMin and CbeMax. It then logs the run in HisGrd and moves
  ''' plotted points to their new layers.
  ''' </summary>
  Private Sub PrcBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcBtn.Click
    If DotNetSupp.GenStrings.IsValid(PrcCls.Text) = True Then
      Dim BegTim As Date = Now()
      SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Updating Points in Memory ... ", False)
      DotNetSupp.GenSystem.DoEvents()
      ' Matches are gathered into NewCls and applied in a second loop, so CurDic is not written
      ' while it is being enumerated.
      Dim NewCls As New Dictionary(Of Integer, Integer)
      If ClsCol.Checked = True Then
        ' CbcRgb must hold three comma-separated numbers, such as "255,128,0". Each string is
        ' converted to an integer for FromArgb's Integer parameters.
        Dim ColStr As New List(Of String)(CbcRgb.Text.Split(","c))
        Dim ColCls As Color = Color.FromArgb(ColStr.Item(0), ColStr.Item(1), ColStr.Item(2))
        For Each KvpPnt As KeyValuePair(Of Integer, LidarPoint) In CurDic
          Dim PntDat As LidarPoint = KvpPnt.Value
          Dim ColDat As Color = Color.FromArgb(PntDat.R, PntDat.G, PntDat.B)
          If DotNetSupp.GenColor.IsSimilar(ColCls, ColDat, CbcTol.Text) Then
            ' The class code is taken from the first two characters of the chosen item, so "02
            ' Ground" yields 2.
            NewCls.Add(KvpPnt.Key, DotNetSupp.GenStrings.ToInteger(PrcCls.Text.Substring(0, 2)))
          End If
        Next
        ' Each history row records the mode, its two parameters and the two-digit class applied.
        HisGrd.Rows.Add("COL", CbcRgb.Text, CbcTol.Text, PrcCls.Text.Substring(0, 2))
      ElseIf ClsElv.Checked = True Then
        Dim ElvMin As Double = DotNetSupp.GenStrings.ToDouble(CbeMin.Text)
        Dim ElvMax As Double = DotNetSupp.GenStrings.ToDouble(CbeMax.Text)
        For Each KvpPnt As KeyValuePair(Of Integer, LidarPoint) In CurDic
          Dim PntDat As LidarPoint = KvpPnt.Value
          If DotNetSupp.GenDouble.Between(PntDat.Z, ElvMin, ElvMax) Then
            NewCls.Add(KvpPnt.Key, DotNetSupp.GenStrings.ToInteger(PrcCls.Text.Substring(0, 2)))
          End If
        Next
        HisGrd.Rows.Add("ELV", CbeMin.Text, CbeMax.Text, PrcCls.Text.Substring(0, 2))
      End If
      ' If neither mode is checked, NewCls stays empty, and only the echo below runs.
      If NewCls.Count > 0 Then
        For Each KvpOne As KeyValuePair(Of Integer, Integer) In NewCls
          ' LidarPoint is a structure, so the copy read out must be written back for the change to
          ' stay in CurDic.
          Dim PntUpd As LidarPoint = CurDic.Item(KvpOne.Key)
          PntUpd.C = KvpOne.Value
          CurDic.Item(KvpOne.Key) = PntUpd
        Next
        ' Only drawing points need their layers refreshed. With nothing plotted, the change lives
        ' in memory alone.
        If PltCnt > 0 Then
          PointsUpdate()
        End If
      End If
      SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Updated (" & CStr(NewCls.Count) &
                              ") Points in Memory ... " & Now.Subtract(BegTim).TotalSeconds.ToString("0.00 Seconds"), True)
      DotNetSupp.GenSystem.DoEvents()
    Else
      SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> No Classification Selected !!!", True)
    End If
  End Sub
  ''' <summary>
  ''' Handles both radio buttons, so only the inputs of the chosen mode are enabled.
  ''' </summary>
  Private Sub ClassDoGray(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClsCol.CheckedChanged, ClsElv.CheckedChanged
    CbcLb1.Enabled = ClsCol.Checked
    CbcRgb.Enabled = ClsCol.Checked
    CbcLb2.Enabled = ClsCol.Checked
    CbcTol.Enabled = ClsCol.Checked
    CbcPik.Enabled = ClsCol.Checked
    CbeLb1.Enabled = ClsElv.Checked
    CbeMin.Enabled = ClsElv.Checked
    CbeLb2.Enabled = ClsElv.Checked
    CbeMax.Enabled = ClsElv.Checked
  End Sub
#End Region

#Region " Form Handling "
  Private Sub MainForm_HandleCreated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.HandleCreated
    ' Applies the dark theme when the editor reports one in use.
    If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then
      DotNetSupp.GenForms.SetDark(CType(Me, Control), AppSupport.AppUseBlu)
    End If
  End Sub
  Private Sub MainForm_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleDestroyed
    ' MainForm_Load reads these same four value names back, so the names on both sides must stay
    ' equal.
    DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "ClsCol", ClsCol.Checked)
    DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "CbcTol", CbcTol.Text)
    DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "ClsElv", ClsElv.Checked)
    DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "PntMax", PntMax.Text)
  End Sub
  Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Defaults apply on first use: color mode on, tolerance 20, elevation mode off, and at most
    ' 128000 plotted points.
    ClsCol.Checked = CBool(DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "ClsCol", True))
    CbcTol.Text = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "CbcTol", "20"))
    ClsElv.Checked = CBool(DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "ClsElv", False))
    PntMax.Text = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "PntMax", "128000"))
    ' SetLayerDict has to run before the loop, which fills PrcCls with items such as "02 Ground".
    SetLayerDict()
    For Each KvpOne As KeyValuePair(Of String, String) In LayDic
      PrcCls.Items.Add(KvpOne.Key & " " & KvpOne.Value)
    Next
  End Sub
  Private Sub MainForm_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
    HisGrd.AutoResizeColumns()
  End Sub
#End Region

#Region " Toolbar Functions "
  ''' <summary>
  ''' Plots every loaded record not yet plotted whose distance from a picked center, as computed by
  ''' SupExtMath.Distance, is within the picked radius.
  ''' </summary>
  Private Sub TbrCir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCir.Click
    If CurDic.Count > 0 Then
      SupExtEditor.ShowPrompt(SupExtEditor.ActEdt())
      Dim PmpOne As New PromptPointOptions("" & vbCrLf & "DS> Center Point:")
      Dim RefOne As PromptPointResult = SupExtEditor.ActEdt().GetPoint(PmpOne)
      If RefOne.Status = PromptStatus.OK Then
        Dim ValRad As Double = SupExtEditor.GetRadius(SupExtEditor.ActEdt(), RefOne.Value)
        If ValRad > 0 Then
          Dim BegTim As Date = Now()
          SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Plotting Qualifying Points ... ", False)
          DotNetSupp.GenSystem.DoEvents()
          Using LocDoc As DocumentLock = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.LockDocument
            Using CurTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
              ModAct = True
              ' The application name is registered before any xdata uses it, since PlotPoint tags
              ' each point with AppNam.
              SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, AppNam)
              Dim SpcIds As ObjectId = SymbolUtilityServices.GetBlockModelSpaceId(SupExtDatabase.ActDbs)
              Dim SpcRec As BlockTableRecord = SpcIds.GetObject(OpenMode.ForWrite)
              For Each KvpPnt As KeyValuePair(Of Integer, LidarPoint) In CurDic
                If IntDic.ContainsKey(KvpPnt.Key) = False Then
                  Dim PntDat As LidarPoint = KvpPnt.Value
                  Dim PntPnt As New Point3d(PntDat.X, PntDat.Y, PntDat.Z)
                  If SupExtMath.Distance(RefOne.Value, PntPnt, False) <= ValRad Then
                    ' A null id means PntMax was reached. The loop stops, but points already added
                    ' are still committed.
                    Dim PltOid As ObjectId = PlotPoint(KvpPnt.Key, KvpPnt.Value)
                    If PltOid.IsValid = False Then
                      Exit For
                    End If
                    OidDic.Add(PltOid, KvpPnt.Key)
                    IntDic.Add(KvpPnt.Key, PltOid)
                  End If
                End If
              Next
              CurTrn.Commit()
              ModAct = False
            End Using
          End Using
          SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Plotting Qualifying Points ... " &
                                  Now.Subtract(BegTim).TotalSeconds.ToString("0.00 Seconds"), True)
          DotNetSupp.GenSystem.DoEvents()
          ' Refreshes the status label with the new plotted count.
          UpdateStats()
        End If
      End If
    End If
  End Sub
  Private Sub TbrHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrHlp.Click
    SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
  End Sub
  Private Sub TbrInf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrInf.Click
    MsgBox("")
  End Sub
  ''' <summary>
  ''' Erases every POINT that carries AppNam xdata, which selects the points PlotPoint made. The
  ''' application name is then removed in a second transaction, after the erase has been committed.
  ''' </summary>
  Private Sub TbrNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrNew.Click
    Dim RasFil As New List(Of TypedValue)
    RasFil.Add(New TypedValue(DxfCode.Start, "POINT"))
    RasFil.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam))
    Dim FilOne As New SelectionFilter(RasFil.ToArray)
    Dim ResOne As PromptSelectionResult = SupExtEditor.ActEdt().SelectAll(FilOne)
    If ResOne.Status = PromptStatus.OK Then
      Using TrnOne As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        Dim LocDoc As DocumentLock = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.LockDocument
        Try
          SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, ResOne.Value.GetObjectIds)
        Finally
          LocDoc.Dispose()
        End Try
        TrnOne.Commit()
      End Using
      Using TrnOne As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        Dim LocDoc As DocumentLock = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.LockDocument
        Try
          SupExtDatabase.RegAppDel(SupExtDatabase.ActDbs, AppNam)
        Finally
          LocDoc.Dispose()
        End Try
        TrnOne.Commit()
      End Using
    End If
    ' The counters and maps are cleared even when nothing was selected, so later plots start from
    ' an empty state.
    PltCnt = 0
    OidDic.Clear()
    IntDic.Clear()
    UpdateStats()
  End Sub
  ''' <summary>
  ''' Loads a LAS or LAZ file into CurDic, replacing any earlier cloud. Old plotted points are
  ''' erased first, because the new keys restart at 0 and would clash with the maps.
  ''' </summary>
  Private Sub TbrOpn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrOpn.Click
    Dim FilDlg As New OpenFileDialog
    FilDlg.Filter = "All Supported Formats|*.las;*.laz|Lidar Format File (*.las)|*.las|Lidar Compressed File (*.laz)|*.laz"
    FilDlg.Title = "Select Lidar File"
    FilDlg.Multiselect = False
    FilDlg.InitialDirectory = SupExtEditor.DwgPath(SupExtEditor.ActEdt)
    If FilDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
      CurCnt = 0
      CurDic.Clear()
      TbrNew.PerformClick()
      Dim BegTim As Date = Now()
      SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Loading Lidar File ... ", False)
      DotNetSupp.GenSystem.DoEvents()
      Dim LasRdr As New laszip.net.LASzip
      LasRdr.open_reader(FilDlg.FileName, True)
      Dim MinPnt As New Point3d(LasRdr.header.min_x, LasRdr.header.min_y, LasRdr.header.min_z)
      Dim MaxPnt As New Point3d(LasRdr.header.max_x, LasRdr.header.max_y, LasRdr.header.max_z)
      CurExt.AddPoint(MinPnt)
      CurExt.AddPoint(MaxPnt)
      Dim TmpPnt(2) As Double, TmpCol() As UInt16
      Dim PntTot As UInt32 = LasRdr.header.number_of_point_records
      ' Nothing for a UInt32 is 0, so a zero legacy point count falls back to the extended count.
      If PntTot = Nothing Then PntTot = LasRdr.header.extended_number_of_point_records
      ' Records are read in file order, and each becomes the next key in CurDic.
      For PntIdx As Integer = 0 To PntTot - 1
        Dim TmpPnr As New LidarPoint
        LasRdr.read_point()
        LasRdr.get_coordinates(TmpPnt)
        TmpPnr.X = TmpPnt(0)
        TmpPnr.Y = TmpPnt(1)
        TmpPnr.Z = TmpPnt(2)
        ' Large intensities are scaled down. For example, 65535 / 1024 is about 63.99 and is
        ' rounded to 64 when stored in the Short, while 1000 is kept as it is.
        If LasRdr.point.intensity > 1024 Then
          TmpPnr.I = LasRdr.point.intensity / 1024
        Else
          TmpPnr.I = LasRdr.point.intensity
        End If
        TmpPnr.C = LasRdr.point.classification
        TmpCol = LasRdr.point.rgb
        ' If any channel exceeds 255, the colors are taken as 16-bit, and all three are reduced by
        ' integer division. For example, (65280, 32768, 256) becomes (255, 128, 1), which then
        ' fits CByte.
        If TmpCol(0) > 255 OrElse TmpCol(1) > 255 OrElse TmpCol(2) > 255 Then
          TmpCol(0) = TmpCol(0) \ 256
          TmpCol(1) = TmpCol(1) \ 256
          TmpCol(2) = TmpCol(2) \ 256
        End If
        TmpPnr.R = CByte(TmpCol(0))
        TmpPnr.G = CByte(TmpCol(1))
        TmpPnr.B = CByte(TmpCol(2))
        CurDic.Add(CurCnt, TmpPnr)
        CurCnt += 1
      Next
      LasRdr.close_reader()
      LasRdr = Nothing
      CurFil = FilDlg.FileName
      ' The elevation range defaults to the header's Z bounds, shown to four decimals.
      CbeMin.Text = MinPnt.Z.ToString("0.0000")
      CbeMax.Text = MaxPnt.Z.ToString("0.0000")
      SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Loading Lidar File ... " & Now.Subtract(BegTim).TotalSeconds.ToString("0.00 Seconds"), True)
      DotNetSupp.GenSystem.DoEvents()
      ' History from the earlier cloud no longer applies, so the grid is emptied.
      HisGrd.Rows.Clear()
      UpdateStats()
    End If
  End Sub
  ''' <summary>
  ''' Works like TbrCir, but with a rectangle picked by two corners. The test is done by
  ''' SupExtExtents3d.Encloses against the extents of those corners.
  ''' </summary>
  Private Sub TbrRec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrRec.Click
    If CurDic.Count > 0 Then
      SupExtEditor.ShowPrompt(SupExtEditor.ActEdt())
      Dim PamOne As New PromptPointOptions("" & vbCrLf & "DS> First Corner:")
      Dim PtpOne As PromptPointResult = SupExtEditor.ActEdt().GetPoint(PamOne)
      If PtpOne.Status = PromptStatus.OK Then
        Dim PamTwo As New PromptCornerOptions("" & vbCrLf & "DS> Other Corner:", PtpOne.Value)
        Dim PtpTwo As PromptPointResult = SupExtEditor.ActEdt().GetCorner(PamTwo)
        If PtpTwo.Status = PromptStatus.OK Then
          Dim PltExt As New Extents3d
          PltExt.AddPoint(PtpOne.Value)
          PltExt.AddPoint(PtpTwo.Value)
          Dim BegTim As Date = Now()
          SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Plotting Qualifying Points ... ", False)
          DotNetSupp.GenSystem.DoEvents()
          Using LocDoc As DocumentLock = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.LockDocument
            Using CurTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
              ModAct = True
              SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, AppNam)
              Dim SpcIds As ObjectId = SymbolUtilityServices.GetBlockModelSpaceId(SupExtDatabase.ActDbs)
              Dim SpcRec As BlockTableRecord = SpcIds.GetObject(OpenMode.ForWrite)
              For Each KvpPnt As KeyValuePair(Of Integer, LidarPoint) In CurDic
                If IntDic.ContainsKey(KvpPnt.Key) = False Then
                  Dim PntRec As LidarPoint = KvpPnt.Value
                  Dim PntLoc As New Point3d(PntRec.X, PntRec.Y, PntRec.Z)
                  If SupExtExtents3d.Encloses(PltExt, New Point3d(PntRec.X, PntRec.Y, PntRec.Z), True) Then
                    Dim PltOid As ObjectId = PlotPoint(KvpPnt.Key, KvpPnt.Value)
                    If PltOid.IsValid = False Then
                      Exit For
                    End If
                    OidDic.Add(PltOid, KvpPnt.Key)
                    IntDic.Add(KvpPnt.Key, PltOid)
                  End If
                End If
              Next
              CurTrn.Commit()
              ModAct = False
            End Using
          End Using
          SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Plotting Qualifying Points ... " &
                                  Now.Subtract(BegTim).TotalSeconds.ToString("0.00 Seconds"), True)
          DotNetSupp.GenSystem.DoEvents()
          UpdateStats()
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' Writes CurDic to a comma-separated text file, then packs it into a new LAZ with a command-line
  ''' tool extracted from SupportExec.bin in the assembly folder.
  ''' </summary>
  Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
    Dim NewDlg As New SaveFileDialog
    NewDlg.Filter = "Lidar Compressed File (*.laz)|*.laz"
    NewDlg.Title = "Output Lidar File"
    If NewDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
      If NewDlg.FileName.ToUpper.Equals(CurFil.ToUpper) = False Then
        Dim LazFil As String = NewDlg.FileName
        Dim RdrExe As String = IO.Path.GetTempPath & "LasZipCli.exe"
        Dim PntFil As String = IO.Path.GetTempPath & "tempfile.txt"
        Dim ZipFil As String = My.Application.Info.DirectoryPath & "\SupportExec.bin"
        ' The tool is unpacked into the temp folder under the file name that RdrExe expects.
        DotNetSupp.GenCompression.DecompressFile(ZipFil, IO.Path.GetFileName(RdrExe), IO.Path.GetTempPath)
        Dim BegDat As Date = Now()
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Processing Points ... ", False)
        DotNetSupp.GenSystem.DoEvents()
        Using CstWrt As New StreamWriter(PntFil, False, Encoding.Default)
          For Each KvpPnt As KeyValuePair(Of Integer, LidarPoint) In CurDic
            Dim TmpPnr As LidarPoint = KvpPnt.Value
            ' Invariant culture keeps "." as the decimal mark. The column order x, y, z, i, c, R,
            ' G, B must match the "-iparse xyzicRGB" argument below.
            CstWrt.WriteLine(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},{1},{2},{3},{4},{5},{6},{7}", TmpPnr.X, TmpPnr.Y, TmpPnr.Z, TmpPnr.I, TmpPnr.C, TmpPnr.R, TmpPnr.G, TmpPnr.B))
          Next
          CstWrt.Close()
        End Using
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Processing Points ... " & Now.Subtract(BegDat).TotalSeconds.ToString("0.00 Seconds"), True)
        DotNetSupp.GenSystem.DoEvents()
        Dim BegTim As Date = Now()
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Packing LAZ File ... ", False)
        DotNetSupp.GenSystem.DoEvents()
        Using LasPak As New Process()
          With LasPak
            .StartInfo.UseShellExecute = False
            .StartInfo.RedirectStandardOutput = True
            .StartInfo.CreateNoWindow = True
            ' Both paths are quoted so that spaces in folder names survive as single arguments.
            .StartInfo.Arguments = "-i " & DotNetSupp.GenStrings.InQuotes(PntFil, Chr(34)) & " -o " &
              DotNetSupp.GenStrings.InQuotes(LazFil, Chr(34)) & " -iparse xyzicRGB"
            .StartInfo.FileName = RdrExe
            .Start()
            ' WaitForExit blocks until packing ends, so the temp files are deleted only after the
            ' tool has finished with them.
            .WaitForExit()
          End With
        End Using
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Packing LAZ File ... " & Now.Subtract(BegTim).TotalSeconds.ToString("0.0000 Seconds"), True)
        DotNetSupp.GenSystem.DoEvents()
        IO.File.Delete(PntFil)
        IO.File.Delete(RdrExe)
      Else
        MsgBox("Cannot Overwrite Original Opened File", MsgBoxStyle.Information, "Lidar Edit")
      End If
    End If
  End Sub
#End Region

#Region " History Management "
  Private Sub HisGrd_CurrentCellDirtyStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HisGrd.CurrentCellDirtyStateChanged
    ' Commits the edit as soon as the cell turns dirty, so the new value reaches the grid without
    ' the user leaving the cell.
    If HisGrd.IsCurrentCellDirty Then
      HisGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End If
  End Sub
  Private Sub HisCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HisCpy.Click
    DotNetSupp.GenDataGrid.Copy(HisGrd)
  End Sub
  Private Sub HisExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HisExl.Click
    DotNetSupp.GenDataGrid.SendToExcel(HisGrd, False)
  End Sub
  Private Sub HisLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HisLod.Click
    ' Loading and saving both use the .leh history file type.
    DotNetSupp.GenDataGrid.FileLoad(HisGrd, "Lidar Edit History File (*.leh)", "")
  End Sub
  Private Sub HisPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HisPrt.Click
    SupExtDataGrid.SendToBrowser(HisGrd)
  End Sub
  Private Sub HisPst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HisPst.Click
    DotNetSupp.GenDataGrid.Paste(HisGrd)
  End Sub
  Private Sub HisSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HisSav.Click
    DotNetSupp.GenDataGrid.FileSave(HisGrd, "Lidar Edit History File (*.leh)")
  End Sub
  Private Sub HisTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HisTbl.Click
    SupExtDataGrid.SendToTable(HisGrd)
  End Sub
  Private Sub HisWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HisWrd.Click
    DotNetSupp.GenDataGrid.SendToWord(HisGrd, False)
  End Sub
#End Region

#Region " Support Functions "
  ''' <summary>
  ''' Adds one DBPoint for a loaded record. It must run inside an open transaction. The point goes
  ''' on a layer named after its class in two digits (class 2 becomes "02"). It carries the record
  ''' key in xdata under AppNam, which is how PointsUpdate finds the record again. It returns
  ''' ObjectId.Null once PltCnt reaches the PntMax limit.
  ''' </summary>
  Private Function PlotPoint(ByVal PntKey As Integer, ByVal PntRec As LidarPoint) As ObjectId
    ' The limit is read from PntMax on each call, so a change to it takes effect at the next
    ' point.
    If PltCnt < DotNetSupp.GenStrings.ToInteger(PntMax.Text) Then
      Dim XdatVal(1) As Object, XdatCod(1) As Short
      Dim LasLoc As New Point3d(PntRec.X, PntRec.Y, PntRec.Z)
      Dim LasPnt As New DBPoint(LasLoc)
      ' CInt makes the sum Integer arithmetic, since adding three Bytes such as 200 + 100 + 50
      ' would overflow a Byte. An all-zero color leaves the point without an explicit color.
      If CInt(PntRec.R) + PntRec.G + PntRec.B > 0 Then
        LasPnt.Color = SupExtColor.System2Color(Color.FromArgb(PntRec.R, PntRec.G, PntRec.B))
      End If
      LasPnt.SetDatabaseDefaults()
      ' Class 2 gives layer "02" and class 18 gives "18", matching the LayDic keys.
      Dim LayNam As String = Format(PntRec.C, "00")
      LasPnt.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, LayNam, -1)
      XdatCod(0) = DxfCode.ExtendedDataRegAppName : XdatVal(0) = AppNam
      ' The second xdata item holds the CurDic key as a 32-bit integer. PointsUpdate reads it back
      ' at index 1.
      XdatCod(1) = DxfCode.ExtendedDataInteger32 : XdatVal(1) = PntKey
      SupExtEntity.XdataSet(LasPnt, XdatCod, XdatVal)
      ' The point is appended through SupExtEditor's active space and transaction, not through
      ' anything passed in.
      SupExtEditor.ActSpc.AppendEntity(LasPnt)
      SupExtEditor.ActTrn.AddNewlyCreatedDBObject(LasPnt, True)
      PltCnt += 1
      Return LasPnt.ObjectId
    Else
      MsgBox("Designated Point Capacity Reached", MsgBoxStyle.Information, "Lidar Edit")
      Return ObjectId.Null
    End If
  End Function
  ''' <summary>
  ''' Moves each plotted point to the layer of the class now stored for its record. Points are found
  ''' by their AppNam xdata rather than through OidDic, and each record is looked up by the key held
  ''' in that xdata.
  ''' </summary>
  Private Sub PointsUpdate()
    Dim BegTim As Date = Now()
    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Updating Drawing Points ... ", False)
    DotNetSupp.GenSystem.DoEvents()
    Dim RasFil As New List(Of TypedValue)
    RasFil.Add(New TypedValue(DxfCode.Start, "POINT"))
    RasFil.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam))
    Dim FilOne As New SelectionFilter(RasFil.ToArray)
    Dim ResOne As PromptSelectionResult = SupExtEditor.ActEdt().SelectAll(FilOne)
    If ResOne.Status = PromptStatus.OK Then
      Using TrnOne As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        Using LocDoc As DocumentLock = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.LockDocument
          For Each CurOid As ObjectId In ResOne.Value.GetObjectIds
            Dim CurPnt As DBPoint = CurOid.GetObject(OpenMode.ForWrite)
            Dim XdatCod(1) As Short, XdatVal(1) As Object
            SupExtEntity.XdataGet(CurPnt, AppNam, XdatCod, XdatVal)
            ' Index 0 holds the application name and index 1 the record key, in the order
            ' PlotPoint wrote them.
            Dim PntKey As Integer = XdatVal(1)
            Dim PntRec As LidarPoint = CurDic.Item(PntKey)
            Dim LayNam As String = Format(PntRec.C, "00")
            ' LayerAdd is called for every point, so a layer for a newly assigned class appears as
            ' needed.
            CurPnt.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, LayNam, -1)
          Next
        End Using
        TrnOne.Commit()
      End Using
    End If
    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Updating Drawing Points ... " & Now.Subtract(BegTim).TotalSeconds.ToString("0.00 Seconds"), True)
    DotNetSupp.GenSystem.DoEvents()
  End Sub
  ''' <summary>
  ''' Lists class codes 00 to 18 with their names. The two-digit keys match the layer names
  ''' PlotPoint builds from LidarPoint.C.
  ''' </summary>
  Private Sub SetLayerDict()
    LayDic.Add("00", "Created, Never Classified")
    LayDic.Add("01", "Unclassified")
    LayDic.Add("02", "Ground")
    LayDic.Add("03", "Low vegetation")
    LayDic.Add("04", "Medium vegetation")
    LayDic.Add("05", "High vegetation")
    LayDic.Add("06", "Buildings")
    LayDic.Add("07", "Low point")
    LayDic.Add("08", "Model key point")
    LayDic.Add("09", "Water")
    LayDic.Add("10", "Rail")
    LayDic.Add("11", "Road Surface")
    LayDic.Add("12", "Reserved")
    LayDic.Add("13", "Wire - Guard (Shield)")
    LayDic.Add("14", "Wire - Conductor (Phase)")
    LayDic.Add("15", "Transmission Tower")
    LayDic.Add("16", "Wire-Structure Connector (Insulator)")
    LayDic.Add("17", "Bridge Deck")
    LayDic.Add("18", "High Noise")
  End Sub
  Private Sub UpdateStats()
    ' For example, 120 plotted points out of 5000 loaded records reads "Showing (120) of (5000)
    ' Points".
    StaLbl.Text = "Showing (" & CStr(PltCnt) & ") of (" & CStr(CurDic.Count) & ") Points"
  End Sub
#End Region

End Class
