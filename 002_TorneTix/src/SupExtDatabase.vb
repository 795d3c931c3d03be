Imports System.IO

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports Application = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' Helpers around a drawing Database: its tables (layers, linetypes, blocks, regapps, styles,
''' views), named dictionaries of xrecords, and the entities of model space. Objects are opened
''' in the caller's transaction when there is one, otherwise in one of their own.
''' </summary>
Public Module SupExtDatabase

#Region "Active database and spaces"

    ''' <summary>The active document's Database.</summary>
    Public Function ActDbs() As Database
        Dim ActDoc As Document = Application.DocumentManager.MdiActiveDocument
        If ActDoc Is Nothing Then Return HostApplicationServices.WorkingDatabase
        Return ActDoc.Database
    End Function

    ''' <summary>Model space of the database, opened in the top transaction.</summary>
    Public Function ModelSpace(ByVal UseDbs As Database, ByVal OpnMod As OpenMode) As BlockTableRecord
        Dim BlkTbl As BlockTable = CType(UseDbs.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
        Return CType(BlkTbl(BlockTableRecord.ModelSpace).GetObject(OpnMod), BlockTableRecord)
    End Function

    '   runs Work in the database's top transaction, or in one of its own that is committed
    Private Sub InTransaction(ByVal UseDbs As Database, ByVal Work As Action(Of Transaction))
        Dim TopTrn As Transaction = UseDbs.TransactionManager.TopTransaction
        If TopTrn IsNot Nothing Then
            Work(TopTrn)
        Else
            Using OwnTrn As Transaction = UseDbs.TransactionManager.StartTransaction()
                Work(OwnTrn)
                OwnTrn.Commit()
            End Using
        End If
    End Sub

#End Region

#Region "Erasing and finding objects"

    ''' <summary>Erases an object.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ObjectErase(ByVal UseDbs As Database, ByVal ObjOid As ObjectId)
        ObjectErase(UseDbs, New ObjectId() {ObjOid})
    End Sub

    ''' <summary>Erases the objects; null, invalid and erased ids are passed over.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ObjectErase(ByVal UseDbs As Database, ByVal ObjIds As IEnumerable(Of ObjectId))
        InTransaction(UseDbs, Sub(Trn)
                                  For Each ObjOid As ObjectId In ObjIds
                                      If ObjOid.IsNull OrElse Not ObjOid.IsValid OrElse ObjOid.IsErased Then Continue For
                                      Trn.GetObject(ObjOid, OpenMode.ForWrite, False).Erase()
                                  Next
                              End Sub)
    End Sub

    ''' <summary>Erases the objects of the collection.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ObjectErase(ByVal UseDbs As Database, ByVal ObjIds As ObjectIdCollection)
        ObjectErase(UseDbs, ObjIds.Cast(Of ObjectId).ToList)
    End Sub

    ''' <summary>The last entity in model space (Null when it is empty).</summary>
    Public Function LastObjectId(ByVal UseDbs As Database) As ObjectId
        Dim RetOid As ObjectId = ObjectId.Null
        InTransaction(UseDbs, Sub(Trn)
                                  For Each EntOid As ObjectId In ModelSpace(UseDbs, OpenMode.ForRead)
                                      RetOid = EntOid
                                  Next
                              End Sub)
        Return RetOid
    End Function

    ''' <summary>
    ''' The entities of model space that come after LasOid (all of them when it is Null),
    ''' optionally only those of a DXF type (e.g. "LWPOLYLINE").
    ''' </summary>
    Public Function NewObjectIds(ByVal UseDbs As Database, ByVal LasOid As ObjectId, ByVal DxfTyp As String) As List(Of ObjectId)
        Dim RetLst As New List(Of ObjectId)
        InTransaction(UseDbs, Sub(Trn)
                                  Dim PasLas As Boolean = LasOid.IsNull
                                  For Each EntOid As ObjectId In ModelSpace(UseDbs, OpenMode.ForRead)
                                      If PasLas Then
                                          If String.IsNullOrEmpty(DxfTyp) OrElse EntOid.ObjectClass.DxfName.Equals(DxfTyp, StringComparison.OrdinalIgnoreCase) Then RetLst.Add(EntOid)
                                      ElseIf EntOid.Equals(LasOid) Then
                                          PasLas = True
                                      End If
                                  Next
                              End Sub)
        Return RetLst
    End Function

    ''' <summary>Moves the entities to the top of model space's draw order.</summary>
    Public Sub ModelFloat(ByVal UseDbs As Database, ByVal ObjIds As IEnumerable(Of ObjectId))
        If ObjIds.Count = 0 Then Exit Sub
        InTransaction(UseDbs, Sub(Trn)
                                  SupExtBlockRec.MoveToTop(ModelSpace(UseDbs, OpenMode.ForRead), ObjIds.ToList)
                              End Sub)
    End Sub

#End Region

#Region "Layers and linetypes"

    ''' <summary>
    ''' The id of a layer, added when missing; ColIdx is the new layer's colour index (-1 keeps
    ''' the default colour). No name gives the current layer.
    ''' </summary>
    Public Function LayerAdd(ByVal UseDbs As Database, ByVal LayNam As String, ByVal ColIdx As Integer) As ObjectId
        If String.IsNullOrEmpty(LayNam) Then Return UseDbs.Clayer
        Dim RetOid As ObjectId = ObjectId.Null
        InTransaction(UseDbs, Sub(Trn)
                                  Dim LayTbl As LayerTable = CType(Trn.GetObject(UseDbs.LayerTableId, OpenMode.ForRead), LayerTable)
                                  If LayTbl.Has(LayNam) Then
                                      RetOid = LayTbl(LayNam)
                                  Else
                                      Dim LayRec As New LayerTableRecord
                                      LayRec.Name = LayNam
                                      If ColIdx >= 0 Then LayRec.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, CShort(ColIdx))
                                      LayTbl.UpgradeOpen()
                                      RetOid = LayTbl.Add(LayRec)
                                      Trn.AddNewlyCreatedDBObject(LayRec, True)
                                  End If
                              End Sub)
        Return RetOid
    End Function

    ''' <summary>The names of the layers, sorted; with IncXrf False the xref-dependent ones are left out.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function LayerList(ByVal UseDbs As Database, ByVal IncXrf As Boolean) As List(Of String)
        Dim RetLst As New List(Of String)
        InTransaction(UseDbs, Sub(Trn)
                                  Dim LayTbl As LayerTable = CType(Trn.GetObject(UseDbs.LayerTableId, OpenMode.ForRead), LayerTable)
                                  For Each LayOid As ObjectId In LayTbl
                                      Dim LayRec As LayerTableRecord = CType(Trn.GetObject(LayOid, OpenMode.ForRead), LayerTableRecord)
                                      If Not IncXrf AndAlso LayRec.IsDependent Then Continue For
                                      RetLst.Add(LayRec.Name)
                                  Next
                              End Sub)
        RetLst.Sort(StringComparer.OrdinalIgnoreCase)
        Return RetLst
    End Function

    ''' <summary>
    ''' Each layer with True when it is visible (on and thawed), sorted by name; with IncXrf
    ''' False the xref-dependent ones are left out.
    ''' </summary>
    Public Function LayerVisDictionary(ByVal UseDbs As Database, ByVal IncXrf As Boolean) As SortedDictionary(Of String, Boolean)
        Dim RetDic As New SortedDictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
        InTransaction(UseDbs, Sub(Trn)
                                  Dim LayTbl As LayerTable = CType(Trn.GetObject(UseDbs.LayerTableId, OpenMode.ForRead), LayerTable)
                                  For Each LayOid As ObjectId In LayTbl
                                      Dim LayRec As LayerTableRecord = CType(Trn.GetObject(LayOid, OpenMode.ForRead), LayerTableRecord)
                                      If Not IncXrf AndAlso LayRec.IsDependent Then Continue For
                                      RetDic(LayRec.Name) = Not (LayRec.IsOff OrElse LayRec.IsFrozen)
                                  Next
                              End Sub)
        Return RetDic
    End Function

    ''' <summary>Erases every entity of model space that lies on the layer.</summary>
    Public Sub LayerEmpty(ByVal UseDbs As Database, ByVal LayNam As String)
        InTransaction(UseDbs, Sub(Trn)
                                  For Each EntOid As ObjectId In ModelSpace(UseDbs, OpenMode.ForRead)
                                      Dim EntObj As Entity = TryCast(Trn.GetObject(EntOid, OpenMode.ForRead), Entity)
                                      If EntObj IsNot Nothing AndAlso EntObj.Layer.Equals(LayNam, StringComparison.OrdinalIgnoreCase) Then
                                          EntObj.UpgradeOpen()
                                          EntObj.Erase()
                                      End If
                                  Next
                              End Sub)
    End Sub

    ''' <summary>The id of a linetype, loaded from the host's linetype file when missing (Continuous when it cannot be).</summary>
    Public Function LtypeAdd(ByVal UseDbs As Database, ByVal LtpNam As String) As ObjectId
        Dim RetOid As ObjectId = ObjectId.Null
        InTransaction(UseDbs, Sub(Trn)
                                  Dim LtpTbl As LinetypeTable = CType(Trn.GetObject(UseDbs.LinetypeTableId, OpenMode.ForRead), LinetypeTable)
                                  If Not LtpTbl.Has(LtpNam) Then
                                      Try
                                          UseDbs.LoadLineTypeFile(LtpNam, IIf(UseDbs.Measurement = MeasurementValue.Metric, "acadiso.lin", "acad.lin"))
                                      Catch ex As System.Exception
                                      End Try
                                  End If
                                  If LtpTbl.Has(LtpNam) Then
                                      RetOid = LtpTbl(LtpNam)
                                  Else
                                      RetOid = LtpTbl("Continuous")
                                  End If
                              End Sub)
        Return RetOid
    End Function

    ''' <summary>The names of the linetypes, sorted; with IncXrf False the xref-dependent ones are left out.</summary>
    Public Function LtypeList(ByVal UseDbs As Database, ByVal IncXrf As Boolean) As List(Of String)
        Dim RetLst As New List(Of String)
        InTransaction(UseDbs, Sub(Trn)
                                  Dim LtpTbl As LinetypeTable = CType(Trn.GetObject(UseDbs.LinetypeTableId, OpenMode.ForRead), LinetypeTable)
                                  For Each LtpOid As ObjectId In LtpTbl
                                      Dim LtpRec As LinetypeTableRecord = CType(Trn.GetObject(LtpOid, OpenMode.ForRead), LinetypeTableRecord)
                                      If Not IncXrf AndAlso LtpRec.IsDependent Then Continue For
                                      RetLst.Add(LtpRec.Name)
                                  Next
                              End Sub)
        RetLst.Sort(StringComparer.OrdinalIgnoreCase)
        Return RetLst
    End Function

    ''' <summary>Each linetype's name with its description.</summary>
    Public Function LtypeCommentDict(ByVal UseDbs As Database) As Dictionary(Of String, String)
        Dim RetDic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        InTransaction(UseDbs, Sub(Trn)
                                  Dim LtpTbl As LinetypeTable = CType(Trn.GetObject(UseDbs.LinetypeTableId, OpenMode.ForRead), LinetypeTable)
                                  For Each LtpOid As ObjectId In LtpTbl
                                      Dim LtpRec As LinetypeTableRecord = CType(Trn.GetObject(LtpOid, OpenMode.ForRead), LinetypeTableRecord)
                                      RetDic(LtpRec.Name) = LtpRec.AsciiDescription
                                  Next
                              End Sub)
        Return RetDic
    End Function

#End Region

#Region "Blocks"

    ''' <summary>
    ''' The names of the block definitions, sorted, without layouts; IncAnon adds the anonymous
    ''' ones, IncXrf the external references and their dependents.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function BlockList(ByVal UseDbs As Database, ByVal IncAnon As Boolean, ByVal IncXrf As Boolean) As List(Of String)
        Dim RetLst As New List(Of String)
        InTransaction(UseDbs, Sub(Trn)
                                  Dim BlkTbl As BlockTable = CType(Trn.GetObject(UseDbs.BlockTableId, OpenMode.ForRead), BlockTable)
                                  For Each BlkOid As ObjectId In BlkTbl
                                      Dim BlkRec As BlockTableRecord = CType(Trn.GetObject(BlkOid, OpenMode.ForRead), BlockTableRecord)
                                      If BlkRec.IsLayout Then Continue For
                                      If Not IncAnon AndAlso BlkRec.IsAnonymous Then Continue For
                                      If Not IncXrf AndAlso (BlkRec.IsFromExternalReference OrElse BlkRec.IsDependent) Then Continue For
                                      RetLst.Add(BlkRec.Name)
                                  Next
                              End Sub)
        RetLst.Sort(StringComparer.OrdinalIgnoreCase)
        Return RetLst
    End Function

    ''' <summary>A block definition by name opened in the given mode, or Nothing when there is none.</summary>
    Public Function BlockRecByName(ByVal UseDbs As Database, ByVal BlkNam As String, ByVal OpnMod As OpenMode) As BlockTableRecord
        Dim BlkTbl As BlockTable = CType(UseDbs.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
        If Not BlkTbl.Has(BlkNam) Then Return Nothing
        Return CType(BlkTbl(BlkNam).GetObject(OpnMod), BlockTableRecord)
    End Function

    ''' <summary>The id of a block definition, added empty when missing.</summary>
    Public Function BlockAdd(ByVal UseDbs As Database, ByVal BlkNam As String) As ObjectId
        Dim RetOid As ObjectId = ObjectId.Null
        InTransaction(UseDbs, Sub(Trn)
                                  Dim BlkTbl As BlockTable = CType(Trn.GetObject(UseDbs.BlockTableId, OpenMode.ForRead), BlockTable)
                                  If BlkTbl.Has(BlkNam) Then
                                      RetOid = BlkTbl(BlkNam)
                                  Else
                                      Dim BlkRec As New BlockTableRecord
                                      BlkRec.Name = BlkNam
                                      BlkRec.Origin = Point3d.Origin
                                      BlkTbl.UpgradeOpen()
                                      RetOid = BlkTbl.Add(BlkRec)
                                      Trn.AddNewlyCreatedDBObject(BlkRec, True)
                                  End If
                              End Sub)
        Return RetOid
    End Function

    ''' <summary>A new anonymous block definition (*U), open for write in the top transaction.</summary>
    Public Function BlockAddAnon(ByVal UseDbs As Database) As BlockTableRecord
        Dim Trn As Transaction = UseDbs.TransactionManager.TopTransaction
        Dim BlkTbl As BlockTable = CType(Trn.GetObject(UseDbs.BlockTableId, OpenMode.ForWrite), BlockTable)
        Dim BlkRec As New BlockTableRecord
        BlkRec.Name = "*U"
        BlkRec.Origin = Point3d.Origin
        BlkTbl.Add(BlkRec)
        Trn.AddNewlyCreatedDBObject(BlkRec, True)
        Return BlkRec
    End Function

    ''' <summary>Each block definition's name with its comments (layouts and anonymous blocks left out).</summary>
    Public Function BlockCommentDict(ByVal UseDbs As Database) As Dictionary(Of String, String)
        Dim RetDic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        InTransaction(UseDbs, Sub(Trn)
                                  Dim BlkTbl As BlockTable = CType(Trn.GetObject(UseDbs.BlockTableId, OpenMode.ForRead), BlockTable)
                                  For Each BlkOid As ObjectId In BlkTbl
                                      Dim BlkRec As BlockTableRecord = CType(Trn.GetObject(BlkOid, OpenMode.ForRead), BlockTableRecord)
                                      If BlkRec.IsLayout OrElse BlkRec.IsAnonymous Then Continue For
                                      RetDic(BlkRec.Name) = BlkRec.Comments
                                  Next
                              End Sub)
        Return RetDic
    End Function

    ''' <summary>Purges the anonymous block definitions that nothing references any more.</summary>
    Public Sub BlockAudit(ByVal UseDbs As Database)
        InTransaction(UseDbs, Sub(Trn)
                                  Dim BlkTbl As BlockTable = CType(Trn.GetObject(UseDbs.BlockTableId, OpenMode.ForRead), BlockTable)
                                  Dim AnoIds As New ObjectIdCollection
                                  For Each BlkOid As ObjectId In BlkTbl
                                      Dim BlkRec As BlockTableRecord = CType(Trn.GetObject(BlkOid, OpenMode.ForRead), BlockTableRecord)
                                      If BlkRec.IsAnonymous AndAlso Not BlkRec.IsLayout Then AnoIds.Add(BlkOid)
                                  Next
                                  If AnoIds.Count = 0 Then Exit Sub
                                  ' Purge keeps only the ids that are safe to erase.
                                  UseDbs.Purge(AnoIds)
                                  For Each BlkOid As ObjectId In AnoIds
                                      Trn.GetObject(BlkOid, OpenMode.ForWrite).Erase()
                                  Next
                              End Sub)
    End Sub

    ''' <summary>
    ''' Makes sure a block definition is in the database, reading it from a drawing when missing:
    ''' BlkPth is the drawing's full path, or the folder that holds BlkNam.dwg. True when the
    ''' block is defined afterwards.
    ''' </summary>
    Public Function BlockLoad(ByVal UseDbs As Database, ByVal BlkPth As String, ByVal BlkNam As String) As Boolean
        Dim HasBlk As Boolean = False
        InTransaction(UseDbs, Sub(Trn)
                                  HasBlk = CType(Trn.GetObject(UseDbs.BlockTableId, OpenMode.ForRead), BlockTable).Has(BlkNam)
                              End Sub)
        If HasBlk Then Return True
        Dim DwgFil As String = BlkPth
        If Directory.Exists(BlkPth) Then DwgFil = Path.Combine(BlkPth, BlkNam & ".dwg")
        If Not File.Exists(DwgFil) Then Return False
        Using SrcDbs As New Database(False, True)
            SrcDbs.ReadDwgFile(DwgFil, FileShare.Read, True, "")
            UseDbs.Insert(BlkNam, SrcDbs, True)
        End Using
        Return True
    End Function

#End Region

#Region "Registered applications, styles, views and layouts"

    ''' <summary>Registers an application name for xdata when it is missing.</summary>
    Public Sub RegAppAdd(ByVal UseDbs As Database, ByVal AppNam As String)
        InTransaction(UseDbs, Sub(Trn)
                                  Dim RegTbl As RegAppTable = CType(Trn.GetObject(UseDbs.RegAppTableId, OpenMode.ForRead), RegAppTable)
                                  If RegTbl.Has(AppNam) Then Exit Sub
                                  Dim RegRec As New RegAppTableRecord
                                  RegRec.Name = AppNam
                                  RegTbl.UpgradeOpen()
                                  RegTbl.Add(RegRec)
                                  Trn.AddNewlyCreatedDBObject(RegRec, True)
                              End Sub)
    End Sub

    ''' <summary>Removes a registered application name.</summary>
    Public Sub RegAppDel(ByVal UseDbs As Database, ByVal AppNam As String)
        InTransaction(UseDbs, Sub(Trn)
                                  Dim RegTbl As RegAppTable = CType(Trn.GetObject(UseDbs.RegAppTableId, OpenMode.ForRead), RegAppTable)
                                  If Not RegTbl.Has(AppNam) Then Exit Sub
                                  Trn.GetObject(RegTbl(AppNam), OpenMode.ForWrite).Erase()
                              End Sub)
    End Sub

    ''' <summary>True when the application name is registered.</summary>
    Public Function HasAppId(ByVal UseDbs As Database, ByVal AppNam As String) As Boolean
        Dim RetVal As Boolean = False
        InTransaction(UseDbs, Sub(Trn)
                                  RetVal = CType(Trn.GetObject(UseDbs.RegAppTableId, OpenMode.ForRead), RegAppTable).Has(AppNam)
                              End Sub)
        Return RetVal
    End Function

    ''' <summary>The text styles by name; with IncShp False the shape files are left out.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function StyleDictionary(ByVal UseDbs As Database, ByVal IncShp As Boolean) As Dictionary(Of String, ObjectId)
        Dim RetDic As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        InTransaction(UseDbs, Sub(Trn)
                                  Dim StyTbl As TextStyleTable = CType(Trn.GetObject(UseDbs.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
                                  For Each StyOid As ObjectId In StyTbl
                                      Dim StyRec As TextStyleTableRecord = CType(Trn.GetObject(StyOid, OpenMode.ForRead), TextStyleTableRecord)
                                      If Not IncShp AndAlso StyRec.IsShapeFile Then Continue For
                                      If StyRec.Name.Length = 0 Then Continue For
                                      RetDic(StyRec.Name) = StyOid
                                  Next
                              End Sub)
        Return RetDic
    End Function

    ''' <summary>The names of the active drawing's dimension styles, sorted; with IncXrf False the xref-dependent ones are left out.</summary>
    Public Function DimStyleList(ByVal IncXrf As Boolean) As List(Of String)
        Dim UseDbs As Database = ActDbs()
        Dim RetLst As New List(Of String)
        InTransaction(UseDbs, Sub(Trn)
                                  Dim DimTbl As DimStyleTable = CType(Trn.GetObject(UseDbs.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
                                  For Each DimOid As ObjectId In DimTbl
                                      Dim DimRec As DimStyleTableRecord = CType(Trn.GetObject(DimOid, OpenMode.ForRead), DimStyleTableRecord)
                                      If Not IncXrf AndAlso DimRec.IsDependent Then Continue For
                                      RetLst.Add(DimRec.Name)
                                  Next
                              End Sub)
        RetLst.Sort(StringComparer.OrdinalIgnoreCase)
        Return RetLst
    End Function

    ''' <summary>
    ''' The names a selection filter needs to find the references of a block in the active drawing:
    ''' its name, and the anonymous copies made of a dynamic block (their asterisks escaped),
    ''' joined by commas.
    ''' </summary>
    Public Function BlockNames(ByVal BlkNam As String) As String
        Dim UseDbs As Database = ActDbs()
        Dim RetLst As New List(Of String) From {BlkNam}
        InTransaction(UseDbs, Sub(Trn)
                                  Dim BlkTbl As BlockTable = CType(Trn.GetObject(UseDbs.BlockTableId, OpenMode.ForRead), BlockTable)
                                  If Not BlkTbl.Has(BlkNam) Then Exit Sub
                                  Dim BlkRec As BlockTableRecord = CType(Trn.GetObject(BlkTbl(BlkNam), OpenMode.ForRead), BlockTableRecord)
                                  If Not BlkRec.IsDynamicBlock Then Exit Sub
                                  For Each AnoOid As ObjectId In BlkRec.GetAnonymousBlockIds
                                      RetLst.Add("`" & CType(Trn.GetObject(AnoOid, OpenMode.ForRead), BlockTableRecord).Name)
                                  Next
                              End Sub)
        Return String.Join(",", RetLst)
    End Function

    ''' <summary>The names of the named views, sorted.</summary>
    Public Function ViewList(ByVal UseDbs As Database) As List(Of String)
        Dim RetLst As New List(Of String)
        InTransaction(UseDbs, Sub(Trn)
                                  Dim VueTbl As ViewTable = CType(Trn.GetObject(UseDbs.ViewTableId, OpenMode.ForRead), ViewTable)
                                  For Each VueOid As ObjectId In VueTbl
                                      RetLst.Add(CType(Trn.GetObject(VueOid, OpenMode.ForRead), ViewTableRecord).Name)
                                  Next
                              End Sub)
        RetLst.Sort(StringComparer.OrdinalIgnoreCase)
        Return RetLst
    End Function

    ''' <summary>The layouts by name.</summary>
    Public Function LayoutDictionary(ByVal UseDbs As Database) As Dictionary(Of String, ObjectId)
        Dim RetDic As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        InTransaction(UseDbs, Sub(Trn)
                                  Dim LyoDic As DBDictionary = CType(Trn.GetObject(UseDbs.LayoutDictionaryId, OpenMode.ForRead), DBDictionary)
                                  For Each LyoEnt As DBDictionaryEntry In LyoDic
                                      RetDic(LyoEnt.Key) = LyoEnt.Value
                                  Next
                              End Sub)
        Return RetDic
    End Function

    ''' <summary>Sets the database's active view to its extents, so a saved file opens showing all of it.</summary>
    Public Sub ZoomExtents(ByVal UseDbs As Database)
        UseDbs.UpdateExt(True)
        Dim MinPnt As Point3d = UseDbs.Extmin
        Dim MaxPnt As Point3d = UseDbs.Extmax
        If MinPnt.X > MaxPnt.X Then Exit Sub
        InTransaction(UseDbs, Sub(Trn)
                                  Dim VptTbl As ViewportTable = CType(Trn.GetObject(UseDbs.ViewportTableId, OpenMode.ForRead), ViewportTable)
                                  If Not VptTbl.Has("*Active") Then Exit Sub
                                  Dim VptRec As ViewportTableRecord = CType(Trn.GetObject(VptTbl("*Active"), OpenMode.ForWrite), ViewportTableRecord)
                                  VptRec.CenterPoint = New Point2d((MinPnt.X + MaxPnt.X) / 2, (MinPnt.Y + MaxPnt.Y) / 2)
                                  Dim VueWid As Double = Math.Max(MaxPnt.X - MinPnt.X, 1.0E-8)
                                  Dim VueHgt As Double = Math.Max(MaxPnt.Y - MinPnt.Y, 1.0E-8)
                                  ' The view keeps its aspect ratio, so the larger side governs.
                                  If VptRec.Width > 0 AndAlso VptRec.Height > 0 Then
                                      Dim VueAsp As Double = VptRec.Width / VptRec.Height
                                      If VueWid / VueHgt > VueAsp Then VueHgt = VueWid / VueAsp Else VueWid = VueHgt * VueAsp
                                  End If
                                  VptRec.Width = VueWid
                                  VptRec.Height = VueHgt
                              End Sub)
    End Sub

    ''' <summary>Attaches a raster image file, reusing the definition already attached for the same name.</summary>
    Public Function ImageLoad(ByVal UseDbs As Database, ByVal ImgFil As String) As RasterImageDef
        Dim RetDef As RasterImageDef = Nothing
        InTransaction(UseDbs, Sub(Trn)
                                  Dim DicOid As ObjectId = RasterImageDef.GetImageDictionary(UseDbs)
                                  If DicOid.IsNull Then DicOid = RasterImageDef.CreateImageDictionary(UseDbs)
                                  Dim ImgDic As DBDictionary = CType(Trn.GetObject(DicOid, OpenMode.ForRead), DBDictionary)
                                  Dim ImgKey As String = Path.GetFileNameWithoutExtension(ImgFil)
                                  If ImgDic.Contains(ImgKey) Then
                                      RetDef = CType(Trn.GetObject(ImgDic.GetAt(ImgKey), OpenMode.ForWrite), RasterImageDef)
                                  Else
                                      RetDef = New RasterImageDef
                                      RetDef.SourceFileName = ImgFil
                                      RetDef.Load()
                                      ImgDic.UpgradeOpen()
                                      ImgDic.SetAt(ImgKey, RetDef)
                                      Trn.AddNewlyCreatedDBObject(RetDef, True)
                                  End If
                              End Sub)
        Return RetDef
    End Function

#End Region

#Region "Xrecords in named dictionaries"

    '   the named dictionary DicNam of the named objects dictionary, added when AddDic and missing
    Private Function NamedDictionary(ByVal Trn As Transaction, ByVal UseDbs As Database, ByVal DicNam As String, ByVal AddDic As Boolean) As DBDictionary
        Dim NodDic As DBDictionary = CType(Trn.GetObject(UseDbs.NamedObjectsDictionaryId, OpenMode.ForRead), DBDictionary)
        If NodDic.Contains(DicNam) Then Return CType(Trn.GetObject(NodDic.GetAt(DicNam), OpenMode.ForRead), DBDictionary)
        If Not AddDic Then Return Nothing
        Dim NewDic As New DBDictionary
        NodDic.UpgradeOpen()
        NodDic.SetAt(DicNam, NewDic)
        Trn.AddNewlyCreatedDBObject(NewDic, True)
        Return NewDic
    End Function

    ''' <summary>Writes the data to the xrecord RecNam of the named dictionary DicNam, adding both as needed.</summary>
    Public Function XRecordSet(ByVal UseDbs As Database, ByVal DicNam As String, ByVal RecNam As String, ByVal RecDat As ResultBuffer) As ObjectId
        Dim RetOid As ObjectId = ObjectId.Null
        InTransaction(UseDbs, Sub(Trn)
                                  Dim UseDic As DBDictionary = NamedDictionary(Trn, UseDbs, DicNam, True)
                                  If UseDic.Contains(RecNam) Then
                                      RetOid = UseDic.GetAt(RecNam)
                                      Dim OldRec As Xrecord = CType(Trn.GetObject(RetOid, OpenMode.ForWrite), Xrecord)
                                      OldRec.Data = RecDat
                                  Else
                                      Dim NewRec As New Xrecord
                                      NewRec.Data = RecDat
                                      UseDic.UpgradeOpen()
                                      RetOid = UseDic.SetAt(RecNam, NewRec)
                                      Trn.AddNewlyCreatedDBObject(NewRec, True)
                                  End If
                              End Sub)
        Return RetOid
    End Function

    ''' <summary>Removes the xrecord RecNam from the named dictionary DicNam (nothing when either is missing).</summary>
    Public Sub XRecordDelete(ByVal UseDbs As Database, ByVal DicNam As String, ByVal RecNam As String)
        InTransaction(UseDbs, Sub(Trn)
                                  Dim UseDic As DBDictionary = NamedDictionary(Trn, UseDbs, DicNam, False)
                                  If UseDic Is Nothing OrElse Not UseDic.Contains(RecNam) Then Exit Sub
                                  Trn.GetObject(UseDic.GetAt(RecNam), OpenMode.ForWrite).Erase()
                              End Sub)
    End Sub

    ''' <summary>The data of the xrecord RecNam of the named dictionary DicNam, or Nothing when either is missing.</summary>
    Public Function XRecordGet(ByVal UseDbs As Database, ByVal DicNam As String, ByVal RecNam As String) As ResultBuffer
        Dim RetBuf As ResultBuffer = Nothing
        InTransaction(UseDbs, Sub(Trn)
                                  Dim UseDic As DBDictionary = NamedDictionary(Trn, UseDbs, DicNam, False)
                                  If UseDic Is Nothing OrElse Not UseDic.Contains(RecNam) Then Exit Sub
                                  Dim RecObj As Xrecord = TryCast(Trn.GetObject(UseDic.GetAt(RecNam), OpenMode.ForRead), Xrecord)
                                  If RecObj IsNot Nothing Then RetBuf = RecObj.Data
                              End Sub)
        Return RetBuf
    End Function

    ''' <summary>The keys of the named dictionary DicNam (empty when it is missing).</summary>
    Public Function XRecordKeys(ByVal UseDbs As Database, ByVal DicNam As String) As List(Of String)
        Dim RetLst As New List(Of String)
        InTransaction(UseDbs, Sub(Trn)
                                  Dim UseDic As DBDictionary = NamedDictionary(Trn, UseDbs, DicNam, False)
                                  If UseDic Is Nothing Then Exit Sub
                                  For Each DicEnt As DBDictionaryEntry In UseDic
                                      RetLst.Add(DicEnt.Key)
                                  Next
                              End Sub)
        Return RetLst
    End Function

    ''' <summary>Renames the entry OldNam of the named dictionary DicNam.</summary>
    Public Sub XRecordRename(ByVal UseDbs As Database, ByVal DicNam As String, ByVal OldNam As String, ByVal NewNam As String)
        InTransaction(UseDbs, Sub(Trn)
                                  Dim UseDic As DBDictionary = NamedDictionary(Trn, UseDbs, DicNam, False)
                                  If UseDic Is Nothing Then Exit Sub
                                  SupExtDictionary.Rename(UseDic, OldNam, NewNam)
                              End Sub)
    End Sub

#End Region

End Module
