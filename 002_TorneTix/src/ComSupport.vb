' Drawing and prompting helpers for an AutoCAD mapping add-in: a labelled tile box, geometry drawn
' from a DataSet, interactive direction and slope input, and file-type classification by
' extension. DrawMapTile and DrawDataSet both compare the source coordinate system with the
' drawing's code from Project.DwgCodeGet and reproject only when the two differ, ignoring case.
' DrawMapTile works inside a transaction that is already open on ActDbs, while DrawDataSet starts
' and commits its own. GetDirection returns an angle in radians, and GetSlope reads and updates a
' slope in percent through its ByRef argument.
Imports DotNetSupp

Module ComSupport

  ''' <summary>
  ''' Needs a transaction already open on ActDbs, because it uses TopTransaction rather than
  ''' starting one. It draws the tile outline as a closed polyline and centres an MText label on the
  ''' box. It then joins both in an anonymous group and returns their ids: the polyline first, then
  ''' the text.
  ''' </summary>
  Public Function DrawMapTile(ByVal BoxExt As Autodesk.AutoCAD.DatabaseServices.Extents3d, ByVal BoxSys As String, ByVal ConStr As String, Optional ByVal PlnWid As Double = 0.0) As System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
    Dim ObjIds As New System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
    Dim Plin As Autodesk.AutoCAD.DatabaseServices.Polyline
    Dim Points As System.Collections.Generic.List(Of Autodesk.AutoCAD.Geometry.Point3d)
    Dim SinDwg As String = Project.DwgCodeGet
    Dim Index As Integer
    Dim Scale As Double

    Dim DwgTrx As Autodesk.AutoCAD.DatabaseServices.Transaction = ActDbs.TransactionManager.TopTransaction
    Dim SinBlkTblRec As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = ModelSpace(ActDbs, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

    ' The corners are taken before any reprojection. When the systems differ, both the corners and
    ' the extents are transformed, so the outline follows the reprojected corners and need not
    ' stay axis-aligned.
    Points = SupExtExtents3d.Points2D(BoxExt)

    ' Reproject extents ?
    If (GenStrings.IsValid(SinDwg) And GenStrings.IsValid(BoxSys)) Then
      If Not (SinDwg.ToUpper.Equals(BoxSys.ToUpper)) Then
        BoxExt = Project.TransformExtents(BoxSys, SinDwg, BoxExt)
        Points = Project.TransformPoints(BoxSys, SinDwg, Points)
      End If
    End If

    Plin = New Autodesk.AutoCAD.DatabaseServices.Polyline(4)
    Plin.SetDatabaseDefaults()
    For Index = 0 To 3
      ' Each vertex is inserted at index 0, so the finished polyline holds the corners in reverse
      ' order. At least four points are required.
      Plin.AddVertexAt(0, SupExtPoint3d.To2D(Points(Index)), 0.0, 0.0, 0.0)
    Next Index
    Plin.Elevation = BoxExt.MaxPoint.Z
    ' The elevation sits at the top of the box and a negative thickness extrudes downward to the
    ' bottom. For example, with Z from 10 to 25 the elevation is 25 and the thickness is -15,
    ' which reaches down to 10.
    Plin.Thickness = -(BoxExt.MaxPoint.Z - BoxExt.MinPoint.Z)
    Plin.ConstantWidth = PlnWid
    Plin.Closed = True
    SinBlkTblRec.AppendEntity(Plin)
    DwgTrx.AddNewlyCreatedDBObject(Plin, True)
    ObjIds.Add(Plin.ObjectId)

    Dim MapTxt As New Autodesk.AutoCAD.DatabaseServices.MText
    MapTxt.SetDatabaseDefaults()
    MapTxt.Attachment = Autodesk.AutoCAD.DatabaseServices.AttachmentPoint.MiddleCenter
    MapTxt.Location = SupExtExtents3d.Center(BoxExt)
    ' MText uses \P as its paragraph break, so CRLF line breaks in the caller's string become
    ' separate lines.
    MapTxt.Contents = ConStr.Replace(Microsoft.VisualBasic.vbCrLf, "\P")
    SinBlkTblRec.AppendEntity(MapTxt)
    DwgTrx.AddNewlyCreatedDBObject(MapTxt, True)
    ' The scale is computed after the text is added to the database, so that ActualWidth reflects
    ' the real text. A box 100 wide holding text 20 wide gives 100/20*0.75 = 3.75, so the label
    ' spans 75% of the box width. Scaling about Location keeps the label centred.
    Scale = ((BoxExt.MaxPoint.X - BoxExt.MinPoint.X) / MapTxt.ActualWidth) * 0.75
    MapTxt.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Scaling(Scale, MapTxt.Location))
    ObjIds.Add(MapTxt.ObjectId)

    Dim GrpDic As Autodesk.AutoCAD.DatabaseServices.DBDictionary = ActDbs.GroupDictionaryId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
    Using TilGrp As New Autodesk.AutoCAD.DatabaseServices.Group
      ' The group is stored under a key built by GenDateTime.DateTimeKey and made anonymous only
      ' after its entities are appended.
      GrpDic.SetAt(GenDateTime.DateTimeKey(Nothing), TilGrp)
      DwgTrx.AddNewlyCreatedDBObject(TilGrp, True)
      TilGrp.Append(SupExtObjectId.ToCollection(ObjIds))
      TilGrp.SetAnonymous()
    End Using

    Return ObjIds

  End Function

  ''' <summary>
  ''' Expects three kinds of table: "_ALLPTS_" holding X/Y/Z rows; "_ALLPRJ_" with one row per layer
  ''' giving TblNam, EpsCod and ShpTyp; and a table named by each TblNam whose rows point into the
  ''' point list through _CRDBEG_ and _CRDEND_. An empty LayLst draws every layer. ImpExt attaches
  ''' attribute columns as xdata.
  ''' </summary>
  Public Sub DrawDataSet(ByVal DatSet As System.Data.DataSet, ByVal LayLst As System.Collections.Generic.List(Of String), ByVal ImpExt As Boolean, Optional ByVal ZomExt As Boolean = True)
    Dim DwgExt As New Autodesk.AutoCAD.DatabaseServices.Extents3d
    Dim DwgHas As Boolean = False
    Dim CurDat As System.DateTime = Now()

    EchoString(ActEdt, "DS> Drawing Geometry ... ", False)
    GenSystem.DoEvents()

    ' Drawing Layers
    Dim AutDbs As Autodesk.AutoCAD.DatabaseServices.Database
    Dim AutTrx As Autodesk.AutoCAD.DatabaseServices.Transaction

    ' 1. Creating Geometry
    Dim AllPts As System.Data.DataTable = DatSet.Tables.Item("_ALLPTS_")
    Dim AllLst As New System.Collections.Generic.List(Of Autodesk.AutoCAD.Geometry.Point3d)
    Dim GeoPnt As Autodesk.AutoCAD.Geometry.Point3d
    Dim PntRow As System.Data.DataRow

    ' The placeholder at index 0 makes the list 1-based, so a _CRDBEG_ of 1 refers to the first
    ' row of "_ALLPTS_".
    AllLst.Add(Nothing)
    For Each PntRow In AllPts.Rows
      GeoPnt = New Autodesk.AutoCAD.Geometry.Point3d(CDbl(PntRow.Item("X")), CDbl(PntRow.Item("Y")), CDbl(PntRow.Item("Z")))
      AllLst.Add(GeoPnt)
    Next PntRow

    ' 2. Draw Data List
    Dim AllTbl As System.Data.DataTable = DatSet.Tables.Item("_ALLPRJ_")
    AutDbs = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

    AutTrx = ActDbs.TransactionManager.StartTransaction()
    Using (AutTrx)
      Dim SinBlkTblRec As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = ModelSpace(AutDbs, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
      Dim PrjDwg As String = Project.DwgCodeGet()

      For Each AllRow As System.Data.DataRow In AllTbl.Rows
        Dim TblExt As New Autodesk.AutoCAD.DatabaseServices.Extents3d
        Dim TblHas As Boolean = False
        Dim GeoLay As String = CStr(AllRow.Item("TblNam"))
        Dim DrwGeo As Boolean = True
        Dim LayId As Autodesk.AutoCAD.DatabaseServices.ObjectId

        ' A non-empty layer list acts as a whitelist of table names; any layer not listed is
        ' skipped entirely.
        If LayLst.Count > 0 Then DrwGeo = LayLst.Contains(GeoLay)
        If (DrwGeo) Then
          Dim EpsCod As String = CStr(AllRow.Item("EpsCod"))
          ' EpsCod must convert to an integer, or CInt throws. The alias it maps to decides
          ' whether this layer is reprojected further down.
          Dim SinDwg As String = Project.FindAliasFromEpsg(CInt(EpsCod))
          Dim ObjLst As New System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)

          LayId = LayerAdd(AutDbs, GeoLay, -1)
          Dim GeoTbl As System.Data.DataTable = DatSet.Tables.Item(GeoLay)
          Dim GeoTyp As String = CStr(AllRow.Item("ShpTyp"))

          Select Case GeoTyp
            Case "Point"

              Dim GeoPtr As Integer
              Dim GeoRow As System.Data.DataRow
              Dim GeoPot As Autodesk.AutoCAD.Geometry.Point3d
              For Each GeoRow In GeoTbl.Rows
                GeoPtr = CInt(GeoRow.Item("_CRDBEG_"))
                GeoPot = AllLst(GeoPtr)
                Dim GeoPid As Autodesk.AutoCAD.DatabaseServices.ObjectId = SupExtBlockRec.AddPoint(SinBlkTblRec, GeoPot)
                Dim Dbp As Autodesk.AutoCAD.DatabaseServices.DBPoint = GeoPid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                Dbp.LayerId = LayId
                If (ImpExt) Then
                  Dim ExtDic As New System.Collections.Generic.Dictionary(Of String, String)
                  For Each ExtCol As System.Data.DataColumn In GeoTbl.Columns
                    ' Columns whose names start or end with an underscore, such as _CRDBEG_, are
                    ' internal and are never exported. For points, null values are left out,
                    ' whereas polylines store them as empty strings.
                    If Not ExtCol.ColumnName.StartsWith("_") AndAlso Not ExtCol.ColumnName.EndsWith("_") AndAlso Not IsDBNull(GeoRow.Item(ExtCol.ColumnName)) Then
                      ExtDic.Add(ExtCol.ColumnName, CStr(GeoRow.Item(ExtCol.ColumnName)))
                    End If
                  Next
                  SupExtEntity.SetExtended(Dbp, ExtDic, "DSMW_XDATA")
                End If
                ' The first point seeds the layer extents as a zero-size box, and later points
                ' grow it.
                If TblHas Then TblExt.AddPoint(GeoPot) Else TblExt = New Autodesk.AutoCAD.DatabaseServices.Extents3d(GeoPot, GeoPot)
                TblHas = True
                ObjLst.Add(Dbp.ObjectId)
              Next

            Case "Polyline", "Polygon"
              Dim BegPtr As String
              Dim EndPtr As String
              Dim PolRow As System.Data.DataRow
              For Each PolRow In GeoTbl.Rows
                BegPtr = PolRow.Item("_CRDBEG_").ToString
                EndPtr = PolRow.Item("_CRDEND_").ToString

                ' Create Polylines 
                If (IsNumeric(BegPtr) AndAlso IsNumeric(EndPtr)) Then
                  Dim ShpCls As Boolean = False
                  Dim GeoPlt As New System.Collections.Generic.List(Of Autodesk.AutoCAD.Geometry.Point3d)
                  ' The range is inclusive, so pointers 5 to 8 give four vertices taken from
                  ' AllLst(5) to AllLst(8).
                  For CrdPtr As Integer = CInt(BegPtr) To CInt(EndPtr)
                    GeoPlt.Add(AllLst(CrdPtr))
                  Next
                  ' When the point list is detected as closed, it is passed through
                  ' SupExtPoint3d.Closed with a 1e-8 tolerance, and the polyline is marked Closed.
                  If (SupExtPoint3d.IsClosed(GeoPlt)) Then
                    GeoPlt = SupExtPoint3d.Closed(GeoPlt, False, 0.00000001)
                    ShpCls = True
                  End If
                  Dim GeoPid As Autodesk.AutoCAD.DatabaseServices.Polyline = SupExtBlockRec.AddLwPolyline(SinBlkTblRec, GeoPlt, Nothing)
                  GeoPid.LayerId = LayId
                  GeoPid.Closed = ShpCls
                  If (ImpExt) Then
                    Dim ExtDic As New System.Collections.Generic.Dictionary(Of String, String)
                    For Each ExtCol As System.Data.DataColumn In GeoTbl.Columns
                      If Not ExtCol.ColumnName.StartsWith("_") AndAlso Not ExtCol.ColumnName.EndsWith("_") Then
                        Dim ExtKey As String = ExtCol.ColumnName
                        Dim ExtVal As String = ""
                        If Not IsDBNull(PolRow.Item(ExtCol.ColumnName)) Then ExtVal = CStr(PolRow.Item(ExtCol.ColumnName))
                        ExtDic.Add(ExtKey, ExtVal)
                      End If
                    Next
                    SupExtEntity.SetExtended(GeoPid, ExtDic, "DSMW_XDATA")
                  End If
                  If TblHas Then TblExt.AddExtents(GeoPid.GeometricExtents) Else TblExt = GeoPid.GeometricExtents
                  TblHas = True
                  ObjLst.Add(GeoPid.ObjectId)
                End If

              Next

          End Select

          ' Reprojection happens after a layer's objects are drawn and is applied per layer. Both
          ' the entities and that layer's extents are transformed, so the zoom below works in
          ' drawing coordinates.
          If GenStrings.IsValid(PrjDwg) AndAlso GenStrings.IsValid(SinDwg) Then
            If Not (SinDwg.ToUpper = PrjDwg.ToUpper) Then
              Using PrjTrn As New ProjectX(SinDwg, PrjDwg)
                PrjTrn.TransformObjects(ObjLst)
                PrjTrn.TransformExtents(TblExt)
              End Using
            End If
          End If
          If TblHas Then
            ' Each layer's extents are merged into the overall drawing extents, and only layers
            ' that actually drew something contribute.
            If DwgHas Then DwgExt.AddExtents(TblExt) Else DwgExt = TblExt
            DwgHas = True
          End If

        End If
      Next

      ' Zooms to everything drawn before committing, with a 0.05 margin factor.
      If (ZomExt) Then ZoomWindow(ActEdt, DwgExt.MinPoint, DwgExt.MaxPoint, 0.05F)
      SetStatus(ActEdt, "Committing Transaction")
      GenSystem.DoEvents()
      AutTrx.Commit()
      SetStatus(ActEdt, "")
      GenSystem.DoEvents()
    End Using

    ' Reports the elapsed time measured from CurDat, which was taken on entry.
    EchoString(ActEdt, "DS> Drawing Geometry ... " & Now.Subtract(CurDat).TotalSeconds.ToString("0.0000 Seconds"), True)
    GenSystem.DoEvents()
  End Sub

  ''' <summary>
  ''' Returns a math angle in radians, or NaN when a sub-prompt does not return OK. Azimuth and
  ''' bearing input are converted through Azimuth2Math, and "North" gives PI/2. The last keyword
  ''' chosen is stored in the registry under KeyStr and becomes the next default, with "Insert" used
  ''' when nothing is stored yet.
  ''' </summary>
  Public Function GetDirection(ByVal CurEdt As Autodesk.AutoCAD.EditorInput.Editor, ByVal PmtStr As String, Optional ByVal KeyStr As String = "AngOpt") As Double
    Dim DegVal As Double = Double.NaN
    Dim RetVal As Double

    Dim PltOpt As New Autodesk.AutoCAD.EditorInput.PromptKeywordOptions(vbCrLf & "DS> " & PmtStr & ":")
    PltOpt.Keywords.Add("Azimuth")
    PltOpt.Keywords.Add("Bearing")
    PltOpt.Keywords.Add("Insert")
    PltOpt.Keywords.Add("Line")
    PltOpt.Keywords.Add("North")
    PltOpt.Keywords.Add("Points")

    Dim AngOws As String = CStr(GenRegistry.RegGetValue("MapWorks", "AppGenSet", KeyStr, "Insert"))
    PltOpt.Keywords.Default = AngOws
    Dim PltRes As Autodesk.AutoCAD.EditorInput.PromptResult = ActEdt.GetKeywords(PltOpt)

    ' Both statuses are accepted, so taking the default keyword and typing one are treated alike.
    If (PltRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK) Or (PltRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Keyword) Then
      Select Case PltRes.StringResult
        Case "Azimuth"

          Dim AziOpt As New Autodesk.AutoCAD.EditorInput.PromptStringOptions(vbCrLf & "DS> Azimuth (DDD.MMSS):")
          Dim AziRes As Autodesk.AutoCAD.EditorInput.PromptResult = ActEdt.GetString(AziOpt)
          If (AziRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK) Then
            RetVal = GenConvert.Dms2DD(AziRes.StringResult)
            DegVal = GenMath.Azimuth2Math(RetVal)
          End If

        Case "Bearing"

          Dim BrgOpt As New Autodesk.AutoCAD.EditorInput.PromptStringOptions(vbCrLf & "DS> Bearing (QDD.MMSS):")
          Dim BrgRes As Autodesk.AutoCAD.EditorInput.PromptResult = ActEdt.GetString(BrgOpt)
          If (BrgRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK) Then
            RetVal = GenConvert.BrgQua2Az(BrgRes.StringResult)
            DegVal = GenMath.Azimuth2Math(RetVal)
          End If

        Case "Insert"

          Dim NthEnt As Autodesk.AutoCAD.DatabaseServices.BlockReference
          Dim NthOpt As New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbCrLf & "DS> Pick North Arrow:")
          NthOpt.SetRejectMessage("Selection Error !!!")
          NthOpt.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.BlockReference), True)
          NthOpt.AllowNone = False
          Dim NthRes As Autodesk.AutoCAD.EditorInput.PromptEntityResult = ActEdt.GetEntity(NthOpt)
          If (NthRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK) Then
            Using NthTrx As Autodesk.AutoCAD.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
              NthEnt = NthRes.ObjectId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
              ' The picked block's Rotation is returned unchanged as the direction.
              DegVal = NthEnt.Rotation
              NthTrx.Commit()
            End Using
          End If

        Case "Line"

          Dim CurObj As Autodesk.AutoCAD.EditorInput.PromptEntityOptions = New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbLf & "DS> Select Linear Segment:")
          CurObj.SetRejectMessage(vbLf & "DS> Selection Error !")
          Dim Objrs As Autodesk.AutoCAD.EditorInput.PromptEntityResult = ActEdt.GetEntity(CurObj)
          If (Objrs.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK) Then
            ' The pick is snapped to the nearest point on the segment, then to its midpoint and to
            ' the endpoint closest to the pick. The angle runs from the midpoint toward that end,
            ' so picking near one end sets which way the direction points.
            Dim LinPt1 As Autodesk.AutoCAD.Geometry.Point3d = GetOsnap(ActEdt, Objrs.PickedPoint, "_nea", True)
            Dim LinPnt As Autodesk.AutoCAD.Geometry.Point3d = GetOsnap(ActEdt, LinPt1, "_mid", True)
            Dim LinPt2 As Autodesk.AutoCAD.Geometry.Point3d = GetOsnap(ActEdt, LinPt1, "_end", True)
            DegVal = SupExtMath.AngleMath(LinPnt, LinPt2)
          End If

        Case "North"
          DegVal = GenDouble.DivideBy(System.Math.PI, 2.0)

        Case "Points"
          Using PntTrx As Autodesk.AutoCAD.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
            Dim PtOne As Points.PickPoint = Points.SelectPoint("DS> First Point:", Nothing)
            If (PtOne.ValPik) Then
              ' The first point is passed as the base for the second pick.
              Dim PtTwo As Points.PickPoint = Points.SelectPoint("DS> Second Point:", PtOne.PntLoc)
              If (PtTwo.ValPik) Then DegVal = SupExtMath.AngleMath(PtOne.PntLoc, PtTwo.PntLoc)
            End If
            PntTrx.Commit()
          End Using
      End Select
      ' The keyword is saved even when the sub-prompt was cancelled and DegVal is still NaN.
      Call GenRegistry.RegPutValue("MapWorks", "AppGenSet", KeyStr, PltRes.StringResult)
      Call EchoString(ActEdt, String.Format("DS> Direction [{0}r], AZI:[{1}], BRG:[{2}]", DegVal.ToString("N6"), GenFormat.FmtDmsAng(GenMath.Math2Azimuth(DegVal), 0), GenFormat.FmtBearing(GenMath.Math2Azimuth(DegVal), 0, 0)), True)

    End If

    Return DegVal
  End Function

  ''' <summary>
  ''' SlpVal is read as a percent and written back as a percent; the function returns True only when
  ''' the prompt returns OK. The prompt shows the current value in three forms; for 50% that is
  ''' atan(0.5), about 26.565°, then 50%, then 1/50*100 = 2:1.
  ''' </summary>
  Public Function GetSlope(ByVal CurEdt As Autodesk.AutoCAD.EditorInput.Editor, ByVal PmtStr As String, ByRef SlpVal As Double) As Boolean
    Dim RetVal As Boolean = False
    Dim SlpTxt As String = ""
    Dim EchoStr As String
    SlpTxt = SlpTxt & GenDouble.ToDegrees(System.Math.Atan(GenDouble.DivideBy(SlpVal, 100.0))).ToString & "°, "
    SlpTxt = SlpTxt & SlpVal.ToString & "%, "
    SlpTxt = SlpTxt & GenDouble.MultiplyBy(GenDouble.DivideBy(1.0, SlpVal), 100.0).ToString & ":1"
    EchoStr = vbCrLf & "DS> " & PmtStr & " (" & SlpTxt & "):"
    Dim SlpOpt As New Autodesk.AutoCAD.EditorInput.PromptStringOptions(EchoStr)
    SlpOpt.DefaultValue = SlpVal.ToString
    SlpOpt.UseDefaultValue = True
    Dim SlpRes As Autodesk.AutoCAD.EditorInput.PromptResult = ActEdt.GetString(SlpOpt)
    If (SlpRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK) Then
      If (SlpRes.StringResult.Contains("°")) Then
        ' Degree input is converted to percent: 30° gives tan(30°)*100, about 57.735.
        SlpVal = (System.Math.Tan(GenMath.Deg2Rad(GenStrings.ToDouble(SlpRes.StringResult.Replace("°", "")))) * 100.0)
      ElseIf (SlpRes.StringResult.Contains(":")) Then
        Dim SlpArr As New System.Collections.Generic.List(Of String)(SlpRes.StringResult.Split(":"c))
        ' The ratio is read as the first number over the second, which is the inverse of the
        ' percent: "2:1" gives 1/2*100 = 50%, matching how the prompt displays ratios.
        SlpVal = ((GenStrings.ToDouble(SlpArr(1)) / GenStrings.ToDouble(SlpArr(0))) * 100.0)
      ElseIf (SlpRes.StringResult.Contains("%")) Then
        SlpVal = GenStrings.ToDouble(SlpRes.StringResult.Replace("%", ""))
      Else
        ' A bare number is taken as a percent.
        SlpVal = GenStrings.ToDouble(SlpRes.StringResult)
      End If
      RetVal = True
    End If
    Return RetVal
  End Function

  ''' <summary>
  ''' The extension is tested against the cloud, grid and TIN import filters in that order, and the
  ''' first match wins. The result is "CLD", "GRD" or "TIN", or an empty string when nothing
  ''' matches.
  ''' </summary>
  Public Function ImportType(ByVal FilNam As String) As String
    Dim RetVal As String = ""
    Dim FilExt As String = System.IO.Path.GetExtension(FilNam).ToUpper

    If (GenSystem.ExtContains(CloudSupport.CldImportFilters(), System.IO.Path.GetExtension(FilNam))) Then
      RetVal = "CLD"
    ElseIf (GenSystem.ExtContains(GridSupport.GrdImportFilters(), System.IO.Path.GetExtension(FilNam))) Then
      RetVal = "GRD"
    ElseIf (GenSystem.ExtContains(TinSupport.TinImportFilters(), System.IO.Path.GetExtension(FilNam))) Then
      RetVal = "TIN"
    End If
    Return RetVal
  End Function

  ''' <summary>
  ''' Uses the same ordering and results as ImportType, but checks the export filter lists instead.
  ''' </summary>
  Public Function ExportType(ByVal FilNam As String) As String
    Dim RetVal As String = ""
    Dim FilExt As String = System.IO.Path.GetExtension(FilNam).ToUpper

    If (GenSystem.ExtContains(CloudSupport.CldExportFilters(), System.IO.Path.GetExtension(FilNam))) Then
      RetVal = "CLD"
    ElseIf (GenSystem.ExtContains(GridSupport.GrdExportFilters(), System.IO.Path.GetExtension(FilNam))) Then
      RetVal = "GRD"
    ElseIf (GenSystem.ExtContains(TinSupport.TinExportFilters(), System.IO.Path.GetExtension(FilNam))) Then
      RetVal = "TIN"
    End If
    Return RetVal
  End Function

End Module
