Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class SurMassPoints

    ''' <summary>
    ''' Runs the processor: the points of every listed file (clouds by the checked classes, grids
    ''' by their nodes, triangulations by their points), moved into the drawing's coordinate system
    ''' when the file has another, go into one work file of records (class byte, easting, northing,
    ''' elevation). The checked filters then thin it in turn (boundary, distance, elevations,
    ''' factor, throw-out) and the result goes to the chosen output: points on the class layers,
    ''' a cloud file, a triangulation or a grid kept in the drawing. Stop ends it between files.
    ''' </summary>
    Private Sub DoProcess()
        Dim WrkFil As String = Path.GetTempFileName
        Dim WrkCnt As UInteger = 0
        Dim UseCls As New List(Of Integer)
        If ClaGrd.Enabled Then
            For RowIdx As Integer = 0 To ClaGrd.RowCount - 1
                If CBool(ClaGrd("ColUse", RowIdx).Value) Then UseCls.Add(RowIdx)
            Next
        End If
        Try
            Using Wrt As New BinaryWriter(File.Open(WrkFil, FileMode.Create))
                For RowIdx As Integer = 0 To PrcGrd.RowCount - 1
                    If Not PrcAct Then Exit Sub
                    Dim SrcFil As String = Path.Combine(CStr(PrcGrd("PthNam", RowIdx).Value), CStr(PrcGrd("FilNam", RowIdx).Value))
                    StaLab.Text = "Reading " & Path.GetFileName(SrcFil)
                    Dim ClsLst As New List(Of Byte), PntLst As New List(Of Point3d)
                    ReadSource(SrcFil, UseCls, PntLst, ClsLst)
                    Dim SrcSys As String = CStr(PrcGrd("CrdSys", RowIdx).Value)
                    If DotNetSupp.GenStrings.IsValid(SrcSys) AndAlso DotNetSupp.GenStrings.IsValid(DwgCod) AndAlso
                       Not SrcSys.Equals(DwgCod, StringComparison.OrdinalIgnoreCase) Then
                        PntLst = Project.TransformPoints(SrcSys, DwgCod, PntLst)
                    End If
                    For PntIdx As Integer = 0 To PntLst.Count - 1
                        DotNetSupp.GenBinary.WriteByte(Wrt, ClsLst(PntIdx), 1)
                        DotNetSupp.GenBinary.WriteDouble(Wrt, PntLst(PntIdx).X, 1)
                        DotNetSupp.GenBinary.WriteDouble(Wrt, PntLst(PntIdx).Y, 1)
                        DotNetSupp.GenBinary.WriteDouble(Wrt, PntLst(PntIdx).Z, 1)
                        If PntIdx Mod 1000 = 0 Then UpdatePerc(CShort(PntIdx * 100L \ Math.Max(PntLst.Count, 1)))
                    Next
                    WrkCnt += CUInt(PntLst.Count)
                    PrcGrd("TotPts", RowIdx).Value = PntLst.Count
                    DotNetSupp.GenForms.SetValue(OvrPro, CInt((RowIdx + 1) * 100 \ PrcGrd.RowCount))
                    DotNetSupp.GenSystem.DoEvents()
                Next
            End Using

            ' Filters, each replacing the work file.
            StaLab.Text = "Filtering"
            If BndApp.Checked AndAlso BndPts IsNot Nothing AndAlso BndPts.Count > 2 Then FilterBoundary(WrkFil, WrkCnt)
            If DisApp.Checked Then FilterDistance(WrkFil, WrkCnt)
            If ElvApp.Checked Then FilterElevations(WrkFil, WrkCnt)
            If FacApp.Checked Then FilterFactor(WrkFil, WrkCnt)
            If IntApp.Checked Then FilterThrowout(WrkFil, WrkCnt)
            If Not PrcAct Then Exit Sub

            ' Output.
            StaLab.Text = "Writing " & WrkCnt & " Points"
            Dim OutCls As New List(Of Byte), PrcPts As New List(Of Point3d)(CInt(Math.Min(WrkCnt, Integer.MaxValue)))
            Using Rdr As New BinaryReader(File.Open(WrkFil, FileMode.Open, FileAccess.Read))
                For RecIdx As Long = 0 To CLng(WrkCnt) - 1
                    OutCls.Add(Rdr.ReadByte)
                    PrcPts.Add(New Point3d(Rdr.ReadDouble, Rdr.ReadDouble, Rdr.ReadDouble))
                Next
            End Using
            WriteOutput(PrcPts, OutCls)
            DotNetSupp.GenForms.SetValue(OutPro, 100)
            StaLab.Text = "Done: " & WrkCnt & " Points"
        Finally
            If File.Exists(WrkFil) Then File.Delete(WrkFil)
            PrcTog.Text = "Start"
            PrcAct = False
        End Try
    End Sub

    ''' <summary>
    ''' The points of one source file and their classes (0 where the file has none).
    ''' </summary>
    Private Sub ReadSource(ByVal SrcFil As String, ByVal UseCls As List(Of Integer), ByVal PntLst As List(Of Point3d), ByVal ClsLst As List(Of Byte))
        Dim SrcExt As String = Path.GetExtension(SrcFil)
        If DotNetSupp.GenSystem.ExtContains(CloudSupport.CldImportFilters, SrcExt) Then
            Using CldFil As New CloudFile
                CldFil.Import(SrcFil, False)
                For Each CldRec As CloudSupport.CloudPoint In CldFil.Records
                    If CldRec.S <> CloudSupport.PointState.Active Then Continue For
                    If UseCls.Count > 0 AndAlso Not UseCls.Contains(CldRec.C) Then Continue For
                    PntLst.Add(New Point3d(CldRec.X, CldRec.Y, CldRec.Z))
                    ClsLst.Add(CByte(Math.Max(0, Math.Min(255, CInt(CldRec.C)))))
                Next
            End Using
        ElseIf DotNetSupp.GenSystem.ExtContains(GridSupport.GrdImportFilters, SrcExt) Then
            Dim GrdFil As New GridFile
            GrdFil.Import(SrcFil, False)
            If GrdFil.IsValid Then PntLst.AddRange(GrdFil.Points)
        ElseIf DotNetSupp.GenSystem.ExtContains(TinSupport.TinImportFilters, SrcExt) Then
            Dim TinObj As New TinFile
            TinObj.Import(SrcFil, False)
            If TinObj.IsValid Then PntLst.AddRange(TinObj.Points)
        End If
        While ClsLst.Count < PntLst.Count
            ClsLst.Add(0)
        End While
    End Sub

    ''' <summary>
    ''' Puts the processed points where the output options say.
    ''' </summary>
    Private Sub WriteOutput(ByVal PrcPts As List(Of Point3d), ByVal OutCls As List(Of Byte))
        If OutFil.Checked Then
            Using CldFil As New CloudFile
                CldFil.AddList(PrcPts)
                CldFil.Export(ExtFil.Text)
            End Using
            Exit Sub
        End If
        Using CurTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            If OutPts.Checked Then
                Dim ModSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                Dim LayDic As New Dictionary(Of Byte, ObjectId)
                For PntIdx As Integer = 0 To PrcPts.Count - 1
                    Dim ClsVal As Byte = OutCls(PntIdx)
                    If Not LayDic.ContainsKey(ClsVal) Then
                        Dim LayNam As String = If(ClaGrd.Enabled, CStr(ClaGrd("ColLay", ClsVal).Value), PntLay.Text)
                        Dim LayCol As Integer = If(ClaGrd.Enabled, DotNetSupp.GenStrings.ToInteger(CStr(ClaGrd("ColCol", ClsVal).Value)), -1)
                        LayDic.Add(ClsVal, SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, If(DotNetSupp.GenStrings.IsValid(LayNam), LayNam, PntLay.Text), LayCol))
                    End If
                    Dim NewPnt As New DBPoint(PrcPts(PntIdx))
                    NewPnt.SetDatabaseDefaults()
                    NewPnt.LayerId = LayDic(ClsVal)
                    ModSpc.AppendEntity(NewPnt)
                    CurTrn.AddNewlyCreatedDBObject(NewPnt, True)
                Next
            ElseIf OutTin.Checked OrElse OutGrd.Checked Then
                Dim NewTin As New TinSurface
                NewTin.SetPoints(PrcPts)
                If NewTin.Build(False) Then
                    If BrkLst IsNot Nothing AndAlso BrkLst.Count > 0 Then NewTin.ApplyBreakLines(BrkLst)
                    If OutTin.Checked Then
                        NewTin.SaveTin(TinNam.Text)
                    Else
                        Dim PntExt As New Extents3d
                        For Each OutPnt As Point3d In PrcPts
                            PntExt.AddPoint(OutPnt)
                        Next
                        Dim NewGrd As New GridSurface(GrdNam.Text, PntExt, CDbl(GrdSiz.Value))
                        NewGrd.ApplyTriangulation(NewTin)
                        NewGrd.SaveGrid(GrdNam.Text)
                    End If
                End If
            End If
            CurTrn.Commit()
        End Using
    End Sub

End Class
