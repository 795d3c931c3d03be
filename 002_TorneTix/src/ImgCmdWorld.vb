Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Module ImgCmdUtils

    ''' <summary>
    ''' Places the selected raster images by their world files (or GeoTIFF tags): pixel sizes,
    ''' rotation terms and the upper-left pixel centre, as ReadWorldParms reads them. Images
    ''' without such information are reported and left alone.
    ''' </summary>
    Public Sub WorldCommand()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim ImgIds As List(Of ObjectId) = SelectImages()
        If ImgIds.Count = 0 Then Exit Sub
        Dim PlcCnt As Integer = 0
        Using ActTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            For Each ImgOid As ObjectId In ImgIds
                Dim ImgRst As RasterImage = CType(ActTrn.GetObject(ImgOid, OpenMode.ForWrite), RasterImage)
                Dim ImgDef As RasterImageDef = CType(ActTrn.GetObject(ImgRst.ImageDefId, OpenMode.ForRead), RasterImageDef)
                Dim ImgFil As String = ImgDef.ActiveFileName
                If Not File.Exists(ImgFil) Then ImgFil = ImgDef.SourceFileName
                Dim WldPar As List(Of Double) = If(File.Exists(ImgFil), ReadWorldParms(ImgFil), New List(Of Double))
                If WldPar.Count < 6 Then
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" & Path.GetFileName(ImgFil) & "] No World Information !!!", True)
                    Continue For
                End If
                Dim PixWid As Double = ImgDef.Size.X, PixHgt As Double = ImgDef.Size.Y
                ' Column step (A, D) and row step (B, E) of the world file; C, F the upper-left
                ' pixel centre, whose outer corner lies half a step back.
                Dim ColStp As New Vector3d(WldPar(0), WldPar(1), 0)
                Dim RowStp As New Vector3d(WldPar(2), WldPar(3), 0)
                Dim UplCnr As Point3d = New Point3d(WldPar(4), WldPar(5), 0) - ColStp * 0.5 - RowStp * 0.5
                Dim LowCnr As Point3d = UplCnr + RowStp * PixHgt
                ImgRst.Orientation = New CoordinateSystem3d(LowCnr, ColStp * PixWid, RowStp.Negate * PixHgt)
                PlcCnt += 1
            Next
            ActTrn.Commit()
        End Using
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Images Placed: " & PlcCnt & " of " & ImgIds.Count, True)
    End Sub

    ''' <summary>
    ''' Shows the resolution (drawing units per pixel) of the selected raster images and sets a new
    ''' one: each image is scaled about its insertion point, keeping its direction.
    ''' </summary>
    Public Sub Resolution()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim ImgIds As List(Of ObjectId) = SelectImages()
        If ImgIds.Count = 0 Then Exit Sub
        Using ActTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim CurRes As Double = 0.0
            For Each ImgOid As ObjectId In ImgIds
                Dim ImgRst As RasterImage = CType(ActTrn.GetObject(ImgOid, OpenMode.ForRead), RasterImage)
                Dim ImgDef As RasterImageDef = CType(ActTrn.GetObject(ImgRst.ImageDefId, OpenMode.ForRead), RasterImageDef)
                CurRes = ImgRst.Orientation.Xaxis.Length / Math.Max(ImgDef.Size.X, 1.0)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" & Path.GetFileName(ImgDef.SourceFileName) & "] " &
                                        ImgDef.Size.X & " x " & ImgDef.Size.Y & " Pixels, Resolution " & CurRes.ToString("0.000000"), True)
            Next
            Dim ResOpt As New PromptDoubleOptions(vbCrLf & "DS> New Resolution (Units/Pixel): ")
            ResOpt.AllowNegative = False
            ResOpt.AllowZero = False
            If CurRes > 0 Then ResOpt.DefaultValue = CurRes
            Dim ResRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(ResOpt)
            If ResRes.Status <> PromptStatus.OK Then Exit Sub
            For Each ImgOid As ObjectId In ImgIds
                Dim ImgRst As RasterImage = CType(ActTrn.GetObject(ImgOid, OpenMode.ForWrite), RasterImage)
                Dim ImgDef As RasterImageDef = CType(ActTrn.GetObject(ImgRst.ImageDefId, OpenMode.ForRead), RasterImageDef)
                Dim ImgOri As CoordinateSystem3d = ImgRst.Orientation
                Dim NewU As Vector3d = ImgOri.Xaxis.GetNormal * (ResRes.Value * ImgDef.Size.X)
                Dim NewV As Vector3d = ImgOri.Yaxis.GetNormal * (ResRes.Value * ImgDef.Size.Y)
                ImgRst.Orientation = New CoordinateSystem3d(ImgOri.Origin, NewU, NewV)
            Next
            ActTrn.Commit()
        End Using
    End Sub

    ' Raster images picked by the user; an empty list when the selection is cancelled.
    Private Function SelectImages() As List(Of ObjectId)
        Dim ImgIds As New List(Of ObjectId)
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Raster Images ...")
        Dim SelFlt As New SelectionFilter(New TypedValue() {New TypedValue(DxfCode.Start, "IMAGE")})
        Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFlt)
        If SelRes.Status = PromptStatus.OK Then ImgIds.AddRange(SelRes.Value.GetObjectIds)
        Return ImgIds
    End Function

End Module
