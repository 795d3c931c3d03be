Imports System.Math
Imports System.Globalization
Imports System.IO

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Helpers that add entities to a block table record (model space or a block definition) in
''' the top transaction, and that read, empty, draw and write block definitions. New entities
''' take the drawing's defaults (layer, colour, text size).
''' </summary>
Public Module SupExtBlockRec

    '   appends the entity to the record in the top transaction
    Private Function Append(ByVal BlkRec As BlockTableRecord, ByVal NewEnt As Entity) As ObjectId
        If Not BlkRec.IsWriteEnabled Then BlkRec.UpgradeOpen()
        NewEnt.SetDatabaseDefaults(BlkRec.Database)
        Dim NewOid As ObjectId = BlkRec.AppendEntity(NewEnt)
        BlkRec.Database.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(NewEnt, True)
        Return NewOid
    End Function

#Region "Adding entities"

    ''' <summary>Adds a line; its id.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function AddLine(ByVal BlkRec As BlockTableRecord, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As ObjectId
        Return Append(BlkRec, New Line(BegPnt, EndPnt))
    End Function

    ''' <summary>Adds a line from (X1,Y1) to (X2,Y2) at elevation 0; its id.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function AddLine(ByVal BlkRec As BlockTableRecord, ByVal BegX As Double, ByVal BegY As Double, ByVal EndX As Double, ByVal EndY As Double) As ObjectId
        Return Append(BlkRec, New Line(New Point3d(BegX, BegY, 0), New Point3d(EndX, EndY, 0)))
    End Function

    ''' <summary>Adds a circle; its id.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function AddCircle(ByVal BlkRec As BlockTableRecord, ByVal CenPnt As Point3d, ByVal CirRad As Double) As ObjectId
        Return Append(BlkRec, New Circle(CenPnt, Vector3d.ZAxis, CirRad))
    End Function

    ''' <summary>Adds an arc (angles in radians, counterclockwise from +X).</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function AddArc(ByVal BlkRec As BlockTableRecord, ByVal CenPnt As Point3d, ByVal ArcRad As Double, ByVal BegAng As Double, ByVal EndAng As Double) As Arc
        Dim NewArc As New Arc(CenPnt, ArcRad, BegAng, EndAng)
        Append(BlkRec, NewArc)
        Return NewArc
    End Function

    ''' <summary>Adds an arc along the geometric arc.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function AddArc(ByVal BlkRec As BlockTableRecord, ByVal GeoArc As CircularArc3d) As Arc
        ' The entity's angles are measured from +X about the arc's normal.
        Dim RefAng As Double = GeoArc.ReferenceVector.AngleOnPlane(New Plane(Point3d.Origin, GeoArc.Normal))
        Dim NewArc As New Arc(GeoArc.Center, GeoArc.Normal, GeoArc.Radius, RefAng + GeoArc.StartAngle, RefAng + GeoArc.EndAngle)
        Append(BlkRec, NewArc)
        Return NewArc
    End Function

    ''' <summary>Adds a point; its id.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function AddPoint(ByVal BlkRec As BlockTableRecord, ByVal PntLoc As Point3d) As ObjectId
        Return Append(BlkRec, New DBPoint(PntLoc))
    End Function

    ''' <summary>
    ''' Adds an mtext at the drawing's text size: its place, rotation (radians), attachment and
    ''' contents; its id.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function AddMtext(ByVal BlkRec As BlockTableRecord, ByVal InsPnt As Point3d, ByVal RotAng As Double, ByVal AttPnt As AttachmentPoint, ByVal TxtStr As String) As ObjectId
        Dim NewMtx As New MText
        NewMtx.SetDatabaseDefaults(BlkRec.Database)
        NewMtx.Location = InsPnt
        NewMtx.Rotation = RotAng
        NewMtx.Attachment = AttPnt
        NewMtx.TextHeight = BlkRec.Database.Textsize
        NewMtx.Contents = TxtStr
        Return Append(BlkRec, NewMtx)
    End Function

    ''' <summary>
    ''' Adds a lightweight polyline through the points (at the first point's elevation), with the
    ''' bulges when given.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function AddLwPolyline(ByVal BlkRec As BlockTableRecord, ByVal PntLst As IEnumerable(Of Point3d), ByVal BlgLst As IList(Of Double)) As Polyline
        Dim NewPln As New Polyline
        Dim VtxIdx As Integer = 0
        For Each VtxPnt As Point3d In PntLst
            Dim BlgVal As Double = 0
            If BlgLst IsNot Nothing AndAlso VtxIdx < BlgLst.Count Then BlgVal = BlgLst(VtxIdx)
            NewPln.AddVertexAt(VtxIdx, New Point2d(VtxPnt.X, VtxPnt.Y), BlgVal, 0, 0)
            If VtxIdx = 0 Then NewPln.Elevation = VtxPnt.Z
            VtxIdx += 1
        Next
        Append(BlkRec, NewPln)
        Return NewPln
    End Function

    ''' <summary>Adds a lightweight polyline through the points (at the first point's elevation), with the bulges when given.</summary>
    Public Function AddPolylineX(ByVal BlkRec As BlockTableRecord, ByVal PntLst As IEnumerable(Of Point3d), ByVal BlgLst As IList(Of Double)) As Polyline
        Return AddLwPolyline(BlkRec, PntLst, BlgLst)
    End Function

    ''' <summary>Adds a two-point polyline of constant width.</summary>
    Public Function AddPolyline(ByVal BlkRec As BlockTableRecord, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal PlnWid As Double) As Polyline
        Dim NewPln As Polyline = AddLwPolyline(BlkRec, New Point3d() {BegPnt, EndPnt}, Nothing)
        NewPln.ConstantWidth = PlnWid
        Return NewPln
    End Function

    ''' <summary>Adds a 3d polyline through the points.</summary>
    Public Function Add3dPolyline(ByVal BlkRec As BlockTableRecord, ByVal PntLst As IEnumerable(Of Point3d)) As Polyline3d
        Dim NewPln As New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(PntLst.ToArray), False)
        Append(BlkRec, NewPln)
        Return NewPln
    End Function

    ''' <summary>Adds a spline fitted through the points.</summary>
    Public Function AddSpline(ByVal BlkRec As BlockTableRecord, ByVal PntLst As IEnumerable(Of Point3d)) As Spline
        Dim NewSpl As New Spline(New Point3dCollection(PntLst.ToArray), 3, 0.0)
        Append(BlkRec, NewSpl)
        Return NewSpl
    End Function

    ''' <summary>Adds a multiline of the drawing's current style and scale through the points.</summary>
    Public Function AddMline(ByVal BlkRec As BlockTableRecord, ByVal PntLst As IEnumerable(Of Point3d)) As Mline
        Dim NewMln As New Mline
        NewMln.SetDatabaseDefaults(BlkRec.Database)
        NewMln.Style = BlkRec.Database.CmlstyleID
        NewMln.Normal = Vector3d.ZAxis
        NewMln.Scale = CDbl(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("CMLSCALE"))
        For Each VtxPnt As Point3d In PntLst
            NewMln.AppendSegment(VtxPnt)
        Next
        Append(BlkRec, NewMln)
        Return NewMln
    End Function

    ''' <summary>
    ''' Adds a hatch of the pattern (scale, angle in degrees) inside the closed run of points;
    ''' IsAsso keeps a boundary polyline (added too) associated, IsSol fills solid instead.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function AddHatch(ByVal BlkRec As BlockTableRecord, ByVal PntLst As IList(Of Point3d), ByVal PatNam As String, ByVal PatScl As Double,
                             ByVal PatAng As Double, ByVal IsAsso As Boolean, ByVal IsSol As Boolean) As Hatch
        Dim NewHat As New Hatch
        Append(BlkRec, NewHat)
        NewHat.PatternScale = IIf(PatScl > 0, PatScl, 1.0)
        NewHat.PatternAngle = PatAng * PI / 180
        If IsSol Then
            NewHat.SetHatchPattern(HatchPatternType.PreDefined, "SOLID")
        Else
            NewHat.SetHatchPattern(HatchPatternType.PreDefined, PatNam)
        End If
        Dim VtxCol As New Point2dCollection
        For Each VtxPnt As Point3d In PntLst
            VtxCol.Add(New Point2d(VtxPnt.X, VtxPnt.Y))
        Next
        If VtxCol.Count > 0 AndAlso Not VtxCol(0).IsEqualTo(VtxCol(VtxCol.Count - 1)) Then VtxCol.Add(VtxCol(0))
        If IsAsso Then
            Dim BndPln As Polyline = AddLwPolyline(BlkRec, PntLst, Nothing)
            BndPln.Closed = True
            NewHat.Associative = True
            NewHat.AppendLoop(HatchLoopTypes.Default, New ObjectIdCollection(New ObjectId() {BndPln.ObjectId}))
        Else
            Dim BlgCol As New DoubleCollection(Enumerable.Repeat(0.0, VtxCol.Count).ToArray)
            NewHat.AppendLoop(HatchLoopTypes.Polyline, VtxCol, BlgCol)
        End If
        NewHat.EvaluateHatch(True)
        Return NewHat
    End Function

    ''' <summary>
    ''' Adds a hatch of the pattern (scale) inside the closed boundary entity, associated with it
    ''' when IsAsso; its id (Null when the boundary gives no hatch).
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function AddHatch(ByVal BlkRec As BlockTableRecord, ByVal BndOid As ObjectId, ByVal PatNam As String, ByVal PatScl As Double, ByVal IsAsso As Boolean) As ObjectId
        Dim NewHat As New Hatch
        Dim NewOid As ObjectId = Append(BlkRec, NewHat)
        NewHat.PatternScale = IIf(PatScl > 0, PatScl, 1.0)
        NewHat.SetHatchPattern(HatchPatternType.PreDefined, PatNam)
        NewHat.Associative = IsAsso
        Try
            NewHat.AppendLoop(HatchLoopTypes.Outermost, New ObjectIdCollection(New ObjectId() {BndOid}))
            NewHat.EvaluateHatch(True)
        Catch ex As System.Exception
            NewHat.Erase()
            Return ObjectId.Null
        End Try
        Return NewOid
    End Function

    ''' <summary>Adds a reference to an attached raster image at the point, at the scale (its size in drawing units times the scale).</summary>
    Public Function AddImage(ByVal BlkRec As BlockTableRecord, ByVal ImgDef As RasterImageDef, ByVal InsPnt As Point3d, ByVal ImgScl As Double) As RasterImage
        Dim ImgSiz As Vector2d = ImgDef.Size
        Return AddImage(BlkRec, ImgDef, InsPnt, ImgSiz.X * ImgScl, ImgSiz.Y * ImgScl)
    End Function

    ''' <summary>Adds a reference to an attached raster image with its lower left corner at the point, of the width and height.</summary>
    Public Function AddImage(ByVal BlkRec As BlockTableRecord, ByVal ImgDef As RasterImageDef, ByVal InsPnt As Point3d, ByVal ImgWid As Double, ByVal ImgHgt As Double) As RasterImage
        Dim NewImg As New RasterImage
        NewImg.ImageDefId = ImgDef.ObjectId
        NewImg.Orientation = New CoordinateSystem3d(InsPnt, New Vector3d(ImgWid, 0, 0), New Vector3d(0, ImgHgt, 0))
        NewImg.ShowImage = True
        Append(BlkRec, NewImg)
        NewImg.AssociateRasterDef(ImgDef)
        Return NewImg
    End Function

    ''' <summary>
    ''' Inserts the block at the point (uniform scale, rotation in radians) with its attributes,
    ''' filled from the dictionary by tag where it names them, otherwise with their defaults.
    ''' </summary>
    Public Function AddInsert(ByVal BlkRec As BlockTableRecord, ByVal BlkDef As BlockTableRecord, ByVal InsPnt As Point3d, ByVal InsScl As Double,
                              ByVal RotAng As Double, ByVal AttDic As IDictionary(Of String, String)) As BlockReference
        Dim NewRef As New BlockReference(InsPnt, BlkDef.ObjectId)
        NewRef.ScaleFactors = New Scale3d(InsScl, InsScl, InsScl)
        NewRef.Rotation = RotAng
        Append(BlkRec, NewRef)
        Dim Trn As Transaction = BlkRec.Database.TransactionManager.TopTransaction
        Dim UseDic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        If AttDic IsNot Nothing Then
            For Each AttPar As KeyValuePair(Of String, String) In AttDic
                UseDic(AttPar.Key) = AttPar.Value
            Next
        End If
        For Each DefOid As ObjectId In BlkDef
            Dim AttDef As AttributeDefinition = TryCast(Trn.GetObject(DefOid, OpenMode.ForRead), AttributeDefinition)
            If AttDef Is Nothing OrElse AttDef.Constant Then Continue For
            Dim AttRef As New AttributeReference
            AttRef.SetAttributeFromBlock(AttDef, NewRef.BlockTransform)
            If UseDic.ContainsKey(AttDef.Tag) Then AttRef.TextString = UseDic(AttDef.Tag)
            NewRef.AttributeCollection.AppendAttribute(AttRef)
            Trn.AddNewlyCreatedDBObject(AttRef, True)
        Next
        Return NewRef
    End Function

    ''' <summary>Adds an aligned dimension between two points, its line through them; a text overrides the measurement (empty: the measurement shows).</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function AddDimAli(ByVal BlkRec As BlockTableRecord, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal DimTxt As String) As AlignedDimension
        Dim NewDim As New AlignedDimension(BegPnt, EndPnt, SupExtPoint3d.HalfWayTo(BegPnt, EndPnt), DimTxt, BlkRec.Database.Dimstyle)
        Append(BlkRec, NewDim)
        Return NewDim
    End Function

    ''' <summary>
    ''' Adds a multileader with its arrow at TipPnt and its text at TxtPnt (or, when that is the
    ''' empty point, two text heights up and right of the tip); its id.
    ''' </summary>
    Public Function AddMleader(ByVal BlkRec As BlockTableRecord, ByVal TipPnt As Point3d, ByVal TxtPnt As Point3d, ByVal TxtStr As String) As ObjectId
        Dim TxtHgt As Double = BlkRec.Database.Textsize
        Dim UsePnt As Point3d = IIf(SupExtPoint3d.IsValid(TxtPnt), TxtPnt, New Point3d(TipPnt.X + 2 * TxtHgt, TipPnt.Y + 2 * TxtHgt, TipPnt.Z))
        Dim NewMld As New MLeader
        NewMld.SetDatabaseDefaults(BlkRec.Database)
        NewMld.ContentType = ContentType.MTextContent
        Dim LeaTxt As New MText
        LeaTxt.SetDatabaseDefaults(BlkRec.Database)
        LeaTxt.Contents = TxtStr
        LeaTxt.TextHeight = TxtHgt
        LeaTxt.Location = UsePnt
        NewMld.MText = LeaTxt
        Dim LeaIdx As Integer = NewMld.AddLeaderLine(TipPnt)
        NewMld.AddFirstVertex(LeaIdx, TipPnt)
        NewMld.SetFirstVertex(LeaIdx, TipPnt)
        NewMld.SetLastVertex(LeaIdx, UsePnt)
        Return Append(BlkRec, NewMld)
    End Function

    ''' <summary>
    ''' Adds entities described by strings, one a line, fields split by commas (colour is an ACI
    ''' number, 0 for ByBlock):
    ''' "LL,colour,x1,y1,x2,y2" a line; "LC,colour,x,y,radius" a circle; "PO,colour,x,y" a point;
    ''' "TA,colour,x,y,TAG,height,justify" an attribute definition (justify BL, BC, BR, ML, MC,
    ''' MR, TL, TC or TR); "WO,CI,radius,step" a circular wipeout at the origin whose outline has
    ''' a corner every step degrees.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub AddStrings(ByVal BlkRec As BlockTableRecord, ByVal StrLst As IEnumerable(Of String))
        For Each DefStr As String In StrLst
            Dim FldLst() As String = DefStr.Split(","c)
            Dim NumAt = Function(FldIdx As Integer) As Double
                            Return Double.Parse(FldLst(FldIdx).Trim, CultureInfo.InvariantCulture)
                        End Function
            Dim NewEnt As Entity = Nothing
            Select Case FldLst(0).Trim.ToUpper
                Case "LL"
                    NewEnt = New Line(New Point3d(NumAt(2), NumAt(3), 0), New Point3d(NumAt(4), NumAt(5), 0))
                Case "LC"
                    NewEnt = New Circle(New Point3d(NumAt(2), NumAt(3), 0), Vector3d.ZAxis, NumAt(4))
                Case "PO"
                    NewEnt = New DBPoint(New Point3d(NumAt(2), NumAt(3), 0))
                Case "TA"
                    Dim AttDef As New AttributeDefinition
                    AttDef.SetDatabaseDefaults(BlkRec.Database)
                    AttDef.Tag = FldLst(4).Trim
                    AttDef.Prompt = FldLst(4).Trim
                    AttDef.TextString = ""
                    AttDef.Height = NumAt(5)
                    AttDef.Position = New Point3d(NumAt(2), NumAt(3), 0)
                    SetJustify(AttDef, FldLst(6).Trim.ToUpper)
                    NewEnt = AttDef
                Case "WO"
                    Dim WipRad As Double = NumAt(2)
                    Dim StpAng As Double = If(FldLst.Length > 3 AndAlso NumAt(3) > 0, NumAt(3), 10.0)
                    Dim BndCol As New Point2dCollection
                    For AngVal As Double = 0 To 360 - StpAng / 2 Step StpAng
                        BndCol.Add(New Point2d(WipRad * Cos(AngVal * PI / 180), WipRad * Sin(AngVal * PI / 180)))
                    Next
                    BndCol.Add(BndCol(0))
                    Dim NewWip As New Wipeout
                    NewWip.SetDatabaseDefaults(BlkRec.Database)
                    NewWip.SetFrom(BndCol, Vector3d.ZAxis)
                    Append(BlkRec, NewWip)
                    Continue For
                Case Else
                    Continue For
            End Select
            Append(BlkRec, NewEnt)
            If FldLst(0).Trim.ToUpper <> "WO" Then NewEnt.ColorIndex = CInt(NumAt(1))
            If TypeOf NewEnt Is AttributeDefinition Then CType(NewEnt, AttributeDefinition).AdjustAlignment(BlkRec.Database)
        Next
    End Sub

    Private Sub SetJustify(ByVal TxtObj As DBText, ByVal JusStr As String)
        Dim HorMod As TextHorizontalMode = TextHorizontalMode.TextLeft
        Dim VerMod As TextVerticalMode = TextVerticalMode.TextBase
        If JusStr.Length = 2 Then
            Select Case JusStr(0)
                Case "T"c : VerMod = TextVerticalMode.TextTop
                Case "M"c : VerMod = TextVerticalMode.TextVerticalMid
                Case Else : VerMod = TextVerticalMode.TextBase
            End Select
            Select Case JusStr(1)
                Case "C"c : HorMod = TextHorizontalMode.TextCenter
                Case "R"c : HorMod = TextHorizontalMode.TextRight
                Case Else : HorMod = TextHorizontalMode.TextLeft
            End Select
        End If
        TxtObj.HorizontalMode = HorMod
        TxtObj.VerticalMode = VerMod
        ' Any justification but left-baseline places the text by its alignment point.
        If HorMod <> TextHorizontalMode.TextLeft OrElse VerMod <> TextVerticalMode.TextBase Then TxtObj.AlignmentPoint = TxtObj.Position
    End Sub

#End Region

#Region "Block definitions"

    ''' <summary>Erases the record's entities of the types named in EntTyps (e.g. "DBText"; all of them when it is Nothing).</summary>
    Public Sub EmptyContents(ByVal BlkRec As BlockTableRecord, Optional ByVal EntTyps As IEnumerable(Of String) = Nothing)
        Dim Trn As Transaction = BlkRec.Database.TransactionManager.TopTransaction
        For Each EntOid As ObjectId In BlkRec.Cast(Of ObjectId).ToList
            If EntOid.IsErased Then Continue For
            Dim EntObj As DBObject = Trn.GetObject(EntOid, OpenMode.ForWrite)
            If EntTyps Is Nothing OrElse EntTyps.Contains(EntObj.GetType.Name) Then EntObj.Erase()
        Next
    End Sub

    ''' <summary>The tags of the record's attribute definitions, in order.</summary>
    Public Function TagList(ByVal BlkRec As BlockTableRecord) As List(Of String)
        Dim RetLst As New List(Of String)
        Dim Trn As Transaction = BlkRec.Database.TransactionManager.TopTransaction
        For Each EntOid As ObjectId In BlkRec
            Dim AttDef As AttributeDefinition = TryCast(Trn.GetObject(EntOid, OpenMode.ForRead), AttributeDefinition)
            If AttDef IsNot Nothing Then RetLst.Add(AttDef.Tag)
        Next
        Return RetLst
    End Function

    ''' <summary>The number of references to each block among the record's entities, by block name.</summary>
    Public Function InsertCounts(ByVal BlkRec As BlockTableRecord) As Dictionary(Of String, Integer)
        Dim RetDic As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        Dim Trn As Transaction = BlkRec.Database.TransactionManager.TopTransaction
        For Each EntOid As ObjectId In BlkRec
            Dim BlkRef As BlockReference = TryCast(Trn.GetObject(EntOid, OpenMode.ForRead), BlockReference)
            If BlkRef Is Nothing Then Continue For
            Dim BlkNam As String = BlkRef.Name
            If RetDic.ContainsKey(BlkNam) Then RetDic(BlkNam) += 1 Else RetDic.Add(BlkNam, 1)
        Next
        Return RetDic
    End Function

    ''' <summary>Makes sure the active drawing defines the block, reading BlkNam.dwg from the folder when it does not; True when it is defined.</summary>
    Public Function LoadFromPath(ByVal BlkFol As String, ByVal BlkNam As String) As Boolean
        Return SupExtDatabase.BlockLoad(SupExtDatabase.ActDbs(), BlkFol, BlkNam)
    End Function

    ''' <summary>Writes the block definition to a drawing file of its own (a DXF file when AsDxf).</summary>
    Public Sub WriteToFile(ByVal BlkRec As BlockTableRecord, ByVal FilNam As String, ByVal AsDxf As Boolean)
        Using NewDbs As Database = BlkRec.Database.Wblock(BlkRec.ObjectId)
            If AsDxf Then
                NewDbs.DxfOut(FilNam, 16, DwgVersion.Current)
            Else
                NewDbs.SaveAs(FilNam, DwgVersion.Current)
            End If
        End Using
    End Sub

    '   the record's draw order table, open for write
    Private Function DrawOrder(ByVal BlkRec As BlockTableRecord) As DrawOrderTable
        Return CType(BlkRec.Database.TransactionManager.TopTransaction.GetObject(BlkRec.DrawOrderTableId, OpenMode.ForWrite), DrawOrderTable)
    End Function

    ''' <summary>Puts the entity below all others in the record's draw order.</summary>
    Public Sub MoveToBottom(ByVal BlkRec As BlockTableRecord, ByVal EntOid As ObjectId)
        DrawOrder(BlkRec).MoveToBottom(New ObjectIdCollection(New ObjectId() {EntOid}))
    End Sub

    ''' <summary>Puts the entities above all others in the record's draw order.</summary>
    Public Sub MoveToTop(ByVal BlkRec As BlockTableRecord, ByVal EntIds As IEnumerable(Of ObjectId))
        DrawOrder(BlkRec).MoveToTop(New ObjectIdCollection(EntIds.ToArray))
    End Sub

    ''' <summary>
    ''' A picture of the record's entities: their outlines drawn in black on white, fitted to the
    ''' bitmap and then enlarged by the zoom factor about the centre.
    ''' </summary>
    Public Function ImageCapture(ByVal BlkRec As BlockTableRecord, ByVal ImgWid As Integer, ByVal ImgHgt As Integer, ByVal ZomFac As Double) As System.Drawing.Bitmap
        Dim RetBmp As New System.Drawing.Bitmap(Max(1, ImgWid), Max(1, ImgHgt))
        Dim PthLst As New List(Of List(Of Point3d))
        Dim Trn As Transaction = BlkRec.Database.TransactionManager.TopTransaction
        Dim OwnTrn As Transaction = Nothing
        If Trn Is Nothing Then OwnTrn = BlkRec.Database.TransactionManager.StartTransaction() : Trn = OwnTrn
        Try
            For Each EntOid As ObjectId In BlkRec
                Dim EntObj As Entity = TryCast(Trn.GetObject(EntOid, OpenMode.ForRead), Entity)
                If EntObj Is Nothing Then Continue For
                If TypeOf EntObj Is Curve Then
                    Dim CrvPts As List(Of Point3d) = SupExtEntity.Points(EntObj, 0)
                    If TypeOf EntObj Is Arc OrElse TypeOf EntObj Is Circle OrElse TypeOf EntObj Is Polyline OrElse TypeOf EntObj Is Spline Then
                        CrvPts = SupExtCurve.Densified(CType(EntObj, Curve), Max(CType(EntObj, Curve).GetDistanceAtParameter(CType(EntObj, Curve).EndParam) / 64, 0.000001))
                    End If
                    If CType(EntObj, Curve).Closed AndAlso CrvPts.Count > 0 Then CrvPts.Add(CrvPts(0))
                    PthLst.Add(CrvPts)
                Else
                    Try
                        ' Other entities show as the frame of their extents.
                        Dim EntExt As Extents3d = EntObj.GeometricExtents
                        Dim FrmPts As List(Of Point3d) = SupExtExtents3d.Points2D(EntExt)
                        FrmPts.Add(FrmPts(0))
                        PthLst.Add(FrmPts)
                    Catch ex As System.Exception
                    End Try
                End If
            Next
        Finally
            If OwnTrn IsNot Nothing Then OwnTrn.Commit() : OwnTrn.Dispose()
        End Try
        Using GrpObj As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(RetBmp)
            GrpObj.Clear(System.Drawing.Color.White)
            Dim AllPts As List(Of Point3d) = PthLst.SelectMany(Function(L) L).ToList
            If AllPts.Count = 0 Then Return RetBmp
            Dim AllExt As Extents3d = SupExtPoint3d.Extents(AllPts)
            Dim ExtWid As Double = Max(SupExtExtents3d.Width(AllExt), 0.000001), ExtHgt As Double = Max(SupExtExtents3d.Height(AllExt), 0.000001)
            Dim SclVal As Double = Min((ImgWid - 2) / ExtWid, (ImgHgt - 2) / ExtHgt) * IIf(ZomFac > 0, ZomFac, 1.0)
            Dim CenPnt As Point3d = SupExtExtents3d.Center(AllExt)
            Using PenObj As New System.Drawing.Pen(System.Drawing.Color.Black, 1)
                For Each PthPts As List(Of Point3d) In PthLst
                    If PthPts.Count < 2 Then Continue For
                    Dim ScrPts() As System.Drawing.PointF = PthPts.Select(Function(P) New System.Drawing.PointF(CSng(ImgWid / 2 + (P.X - CenPnt.X) * SclVal), CSng(ImgHgt / 2 - (P.Y - CenPnt.Y) * SclVal))).ToArray
                    GrpObj.DrawLines(PenObj, ScrPts)
                Next
            End Using
        End Using
        Return RetBmp
    End Function

#End Region

End Module
