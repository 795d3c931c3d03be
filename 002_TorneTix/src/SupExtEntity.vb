Imports System.Math

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Helpers for entities: points, elevations, texts, colours, breaking curves, and xdata (the
''' "NAME¦VALUE" fields of DSMW_XDATA among them). Called as SupExtEntity.Member; the forms called
''' unqualified or as extensions are in SupExtensions.
''' </summary>
Public NotInheritable Class SupExtEntity

    Private Sub New()
    End Sub

    '   separates a field's name from its value in the extended data strings
    Private Shared ReadOnly FldSep As Char = ChrW(166)

#Region "Geometry"

    ''' <summary>
    ''' The points of the entity: a curve's vertices (a line's or polyline's segments, arcs and
    ''' straight ones, divided into pieces no longer than ArcRes when that is above zero), a
    ''' multiline's vertices, or the position of a point, text or block.
    ''' </summary>
    Public Shared Function Points(ByVal EntObj As Entity, ByVal ArcRes As Double) As List(Of Point3d)
        Dim RetLst As New List(Of Point3d)
        If TypeOf EntObj Is Curve Then
            Dim CrvObj As Curve = CType(EntObj, Curve)
            If TypeOf CrvObj Is Circle Then
                ' A circle has no vertices; its outline is divided like an arc.
                Dim CirObj As Circle = CType(CrvObj, Circle)
                Dim SegCnt As Integer = If(ArcRes > 0, CInt(Max(4, Ceiling(2 * PI * CirObj.Radius / ArcRes))), 4)
                For SegIdx As Integer = 0 To SegCnt - 1
                    RetLst.Add(CrvObj.GetPointAtParameter(CrvObj.StartParam + (CrvObj.EndParam - CrvObj.StartParam) * SegIdx / SegCnt))
                Next
                Return RetLst
            End If
            Dim VtxLst As List(Of Point3d) = SupExtCurve.Points(CrvObj)
            If ArcRes <= 0 OrElse Not (TypeOf CrvObj Is Polyline OrElse TypeOf CrvObj Is Polyline3d OrElse TypeOf CrvObj Is Line OrElse TypeOf CrvObj Is Arc) Then Return VtxLst
            If TypeOf CrvObj Is Arc OrElse TypeOf CrvObj Is Line Then Return ArcChords(CrvObj, CrvObj.StartParam, CrvObj.EndParam, ArcRes)
            ' One segment a whole parameter, the closing one included on a closed figure.
            For SegIdx As Integer = 0 To CInt(Round(CrvObj.EndParam)) - 1
                Dim ArcPts As List(Of Point3d) = ArcChords(CrvObj, SegIdx, SegIdx + 1, ArcRes)
                ArcPts.RemoveAt(ArcPts.Count - 1)
                RetLst.AddRange(ArcPts)
            Next
            If Not CrvObj.Closed Then RetLst.Add(CrvObj.EndPoint)
        ElseIf TypeOf EntObj Is Mline Then
            For VtxIdx As Integer = 0 To CType(EntObj, Mline).NumberOfVertices - 1
                RetLst.Add(CType(EntObj, Mline).VertexAt(VtxIdx))
            Next
        ElseIf TypeOf EntObj Is DBPoint Then
            RetLst.Add(CType(EntObj, DBPoint).Position)
        ElseIf TypeOf EntObj Is BlockReference Then
            RetLst.Add(CType(EntObj, BlockReference).Position)
        ElseIf TypeOf EntObj Is DBText Then
            RetLst.Add(CType(EntObj, DBText).Position)
        ElseIf TypeOf EntObj Is MText Then
            RetLst.Add(CType(EntObj, MText).Location)
        ElseIf TypeOf EntObj Is Face Then
            RetLst.AddRange(SupExtFace.UniquePoints(CType(EntObj, Face)))
        End If
        Return RetLst
    End Function

    '   the points of a curve between two parameters, its arc divided into chords of at most ArcRes
    Private Shared Function ArcChords(ByVal CrvObj As Curve, ByVal BegPar As Double, ByVal EndPar As Double, ByVal ArcRes As Double) As List(Of Point3d)
        Dim RetLst As New List(Of Point3d)
        Dim BegDst As Double = CrvObj.GetDistanceAtParameter(BegPar)
        Dim EndDst As Double = CrvObj.GetDistanceAtParameter(EndPar)
        Dim SegCnt As Integer = CInt(Max(1, Ceiling((EndDst - BegDst) / ArcRes)))
        For SegIdx As Integer = 0 To SegCnt
            RetLst.Add(CrvObj.GetPointAtDist(BegDst + (EndDst - BegDst) * SegIdx / SegCnt))
        Next
        Return RetLst
    End Function

    ''' <summary>The extents of all the entities.</summary>
    Public Shared Function Extents(ByVal EntLst As IEnumerable(Of Entity)) As Extents3d
        Dim RetExt As New Extents3d
        Dim HasExt As Boolean = False
        For Each EntObj As Entity In EntLst
            Dim EntExt As Extents3d = EntObj.GeometricExtents
            If HasExt Then RetExt.AddExtents(EntExt) Else RetExt = EntExt : HasExt = True
        Next
        Return RetExt
    End Function

    ''' <summary>The extents of the entities of a block table record (as drawn at its origin).</summary>
    Public Shared Function Extents(ByVal BlkRec As BlockTableRecord) As Extents3d
        Dim EntLst As New List(Of Entity)
        For Each EntOid As ObjectId In BlkRec
            Dim EntObj As Entity = TryCast(EntOid.GetObject(OpenMode.ForRead), Entity)
            If EntObj IsNot Nothing Then EntLst.Add(EntObj)
        Next
        Return Extents(EntLst)
    End Function

    ''' <summary>True when the entity is closed (a closed curve or multiline, a circle, or a curve ending where it starts).</summary>
    Public Shared Function IsClosed(ByVal EntObj As Entity) As Boolean
        If TypeOf EntObj Is Mline Then Return CType(EntObj, Mline).IsClosed
        Dim CrvObj As Curve = TryCast(EntObj, Curve)
        If CrvObj Is Nothing Then Return False
        If CrvObj.Closed Then Return True
        If TypeOf CrvObj Is Line Then Return False
        Return CrvObj.StartPoint.IsEqualTo(CrvObj.EndPoint)
    End Function

    ''' <summary>True for lines, arcs, circles and polylines (curves made of straight and circular pieces).</summary>
    Public Shared Function IsLinear(ByVal EntObj As Entity) As Boolean
        Return TypeOf EntObj Is Line OrElse TypeOf EntObj Is Arc OrElse TypeOf EntObj Is Circle OrElse
               TypeOf EntObj Is Polyline OrElse TypeOf EntObj Is Polyline2d OrElse TypeOf EntObj Is Polyline3d
    End Function

    ''' <summary>The area the closed entity covers in plan (0 when it is open).</summary>
    Public Shared Function Area2D(ByVal EntObj As Entity) As Double
        If TypeOf EntObj Is Curve Then Return SupExtCurve.Area2D(CType(EntObj, Curve))
        If TypeOf EntObj Is Face Then Return SupExtFace.Area2D(CType(EntObj, Face))
        If TypeOf EntObj Is Region Then Return CType(EntObj, Region).Area
        If TypeOf EntObj Is Hatch Then Return CType(EntObj, Hatch).Area
        Return 0
    End Function

    ''' <summary>The points where two entities cross each other.</summary>
    Public Shared Function IntersectPoints(ByVal EntOne As Entity, ByVal EntTwo As Entity) As List(Of Point3d)
        Dim IntPts As New Point3dCollection
        EntOne.IntersectWith(EntTwo, Intersect.OnBothOperands, IntPts, IntPtr.Zero, IntPtr.Zero)
        Return IntPts.Cast(Of Point3d).ToList
    End Function

    ''' <summary>The elevation of the entity (of its first point for a line or a 3d curve).</summary>
    Public Shared Function GetElevation(ByVal EntObj As Entity) As Double
        If TypeOf EntObj Is Polyline Then Return CType(EntObj, Polyline).Elevation
        If TypeOf EntObj Is Polyline2d Then Return CType(EntObj, Polyline2d).Elevation
        If TypeOf EntObj Is Curve Then Return CType(EntObj, Curve).StartPoint.Z
        Dim EntPts As List(Of Point3d) = Points(EntObj, 0)
        If EntPts.Count > 0 Then Return EntPts(0).Z
        Return 0
    End Function

    ''' <summary>
    ''' Sets the entity's elevation: a polyline's elevation, every point of a line or 3d
    ''' polyline, or the position of other entities.
    ''' </summary>
    Public Shared Sub SetElevation(ByVal EntObj As Entity, ByVal NewElv As Double)
        If Not EntObj.IsWriteEnabled Then EntObj.UpgradeOpen()
        If TypeOf EntObj Is Polyline Then
            CType(EntObj, Polyline).Elevation = NewElv
        ElseIf TypeOf EntObj Is Polyline2d Then
            CType(EntObj, Polyline2d).Elevation = NewElv
        ElseIf TypeOf EntObj Is Line Then
            Dim LinObj As Line = CType(EntObj, Line)
            LinObj.StartPoint = SupExtPoint3d.Flattened(LinObj.StartPoint, NewElv)
            LinObj.EndPoint = SupExtPoint3d.Flattened(LinObj.EndPoint, NewElv)
        ElseIf TypeOf EntObj Is Polyline3d Then
            For Each VtxOid As ObjectId In CType(EntObj, Polyline3d)
                Dim VtxObj As PolylineVertex3d = CType(VtxOid.GetObject(OpenMode.ForWrite), PolylineVertex3d)
                VtxObj.Position = SupExtPoint3d.Flattened(VtxObj.Position, NewElv)
            Next
        Else
            EntObj.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, NewElv - GetElevation(EntObj))))
        End If
    End Sub

    ''' <summary>The entity's colour as a system colour, ByLayer taken from its layer (ByBlock as white).</summary>
    Public Shared Function TrueColor(ByVal EntObj As Entity) As System.Drawing.Color
        Dim UseCol As Autodesk.AutoCAD.Colors.Color = EntObj.Color
        If UseCol.IsByLayer Then
            Dim LayRec As LayerTableRecord = CType(EntObj.LayerId.GetObject(OpenMode.ForRead), LayerTableRecord)
            UseCol = LayRec.Color
        ElseIf UseCol.IsByBlock Then
            Return System.Drawing.Color.White
        End If
        Return SupExtColor.Color2System(UseCol)
    End Function

    ''' <summary>Marks the entity's graphics as changed, so it shows anew without a regeneration.</summary>
    Public Shared Sub Update(ByVal EntObj As Entity)
        If Not EntObj.IsWriteEnabled Then EntObj.UpgradeOpen()
        EntObj.RecordGraphicsModified(True)
    End Sub

#End Region

#Region "Breaking"

    ''' <summary>
    ''' Breaks the curve at the points (those on it), adding the pieces to its space with its
    ''' properties; the curve itself is erased when EraOld. The pieces' ids.
    ''' </summary>
    Public Shared Function Break(ByVal EntObj As Entity, ByVal BrkPts As IEnumerable(Of Point3d), ByVal EraOld As Boolean) As List(Of ObjectId)
        Dim RetLst As New List(Of ObjectId)
        Dim CrvObj As Curve = TryCast(EntObj, Curve)
        If CrvObj Is Nothing Then Return RetLst
        Dim ParLst As New SortedSet(Of Double)
        For Each BrkPnt As Point3d In BrkPts
            Dim CloPnt As Point3d = CrvObj.GetClosestPointTo(BrkPnt, False)
            If SupExtMath.Distance(CloPnt, BrkPnt, True) > 0.0001 Then Continue For
            Dim BrkPar As Double = CrvObj.GetParameterAtPoint(CloPnt)
            If Abs(BrkPar - CrvObj.StartParam) < 0.000001 OrElse Abs(BrkPar - CrvObj.EndParam) < 0.000001 Then
                If Not CrvObj.Closed Then Continue For
            End If
            ParLst.Add(BrkPar)
        Next
        If ParLst.Count = 0 Then Return RetLst
        Dim Trn As Transaction = CrvObj.Database.TransactionManager.TopTransaction
        Dim OwnRec As BlockTableRecord = CType(Trn.GetObject(CrvObj.OwnerId, OpenMode.ForWrite), BlockTableRecord)
        Dim BrkCol As New Point3dCollection(ParLst.Select(Function(P) CrvObj.GetPointAtParameter(P)).ToArray)
        For Each NewObj As DBObject In CrvObj.GetSplitCurves(BrkCol)
            Dim NewEnt As Entity = CType(NewObj, Entity)
            NewEnt.SetPropertiesFrom(CrvObj)
            RetLst.Add(OwnRec.AppendEntity(NewEnt))
            Trn.AddNewlyCreatedDBObject(NewEnt, True)
        Next
        If EraOld Then
            If Not CrvObj.IsWriteEnabled Then CrvObj.UpgradeOpen()
            CrvObj.Erase()
        End If
        Return RetLst
    End Function

    ''' <summary>
    ''' Breaks every curve of the list where it crosses another of them; the originals are erased
    ''' unless KepOld. The ids of the curves that remain (pieces, and the curves nothing crossed).
    ''' </summary>
    Public Shared Function BreakupAll(ByVal ObjIds As IList(Of ObjectId), ByVal KepOld As Boolean) As List(Of ObjectId)
        Dim RetLst As New List(Of ObjectId)
        If ObjIds.Count = 0 Then Return RetLst
        Dim UseDbs As Database = ObjIds(0).Database
        Using Trn As Transaction = UseDbs.TransactionManager.StartTransaction()
            Dim CrvLst As New List(Of Curve)
            For Each ObjOid As ObjectId In ObjIds
                Dim CrvObj As Curve = TryCast(Trn.GetObject(ObjOid, OpenMode.ForRead), Curve)
                If CrvObj IsNot Nothing Then CrvLst.Add(CrvObj)
            Next
            For CrvIdx As Integer = 0 To CrvLst.Count - 1
                Dim BrkPts As New List(Of Point3d)
                For OthIdx As Integer = 0 To CrvLst.Count - 1
                    If OthIdx = CrvIdx Then Continue For
                    BrkPts.AddRange(IntersectPoints(CrvLst(CrvIdx), CrvLst(OthIdx)))
                Next
                Dim NewIds As List(Of ObjectId) = Break(CrvLst(CrvIdx), BrkPts, Not KepOld)
                If NewIds.Count = 0 OrElse KepOld Then RetLst.Add(CrvLst(CrvIdx).ObjectId)
                RetLst.AddRange(NewIds)
            Next
            Trn.Commit()
        End Using
        Return RetLst
    End Function

#End Region

#Region "Texts"

    ''' <summary>Lets a prompt for an entity accept the objects that carry text.</summary>
    Public Shared Sub AddAllowed(ByVal EntOpt As PromptEntityOptions)
        EntOpt.AddAllowedClass(GetType(DBText), False)
        EntOpt.AddAllowedClass(GetType(MText), False)
        EntOpt.AddAllowedClass(GetType(BlockReference), False)
        EntOpt.AddAllowedClass(GetType(MLeader), False)
    End Sub

    ''' <summary>True for a text, an mtext, an attribute and a leader with mtext.</summary>
    Public Shared Function HasText(ByVal EntObj As Entity) As Boolean
        If TypeOf EntObj Is DBText OrElse TypeOf EntObj Is MText Then Return True
        If TypeOf EntObj Is MLeader Then Return CType(EntObj, MLeader).ContentType = ContentType.MTextContent
        Return False
    End Function

    ''' <summary>The entity's text: plain (formatting removed) when PlnTxt, else as stored ("" when it has none).</summary>
    Public Shared Function GetText(ByVal EntObj As Entity, ByVal PlnTxt As Boolean) As String
        If TypeOf EntObj Is DBText Then Return CType(EntObj, DBText).TextString
        If TypeOf EntObj Is MText Then
            Dim MtxObj As MText = CType(EntObj, MText)
            Return IIf(PlnTxt, MtxObj.Text, MtxObj.Contents)
        End If
        If TypeOf EntObj Is MLeader AndAlso HasText(EntObj) Then
            Dim MtxObj As MText = CType(EntObj, MLeader).MText
            Return IIf(PlnTxt, MtxObj.Text, MtxObj.Contents)
        End If
        Return ""
    End Function

#End Region

#Region "Extended data"

    ''' <summary>The names of the applications whose xdata the entity carries.</summary>
    Public Shared Function XdataNames(ByVal EntObj As DBObject) As List(Of String)
        Dim RetLst As New List(Of String)
        Using XdaBuf As ResultBuffer = EntObj.XData
            If XdaBuf Is Nothing Then Return RetLst
            For Each XdaVal As TypedValue In XdaBuf
                If XdaVal.TypeCode = DxfCode.ExtendedDataRegAppName Then RetLst.Add(CStr(XdaVal.Value))
            Next
        End Using
        Return RetLst
    End Function

    ''' <summary>
    ''' Reads the entity's xdata for the application: the codes and values, the application's
    ''' own entry first. False (and both Nothing) when it has none.
    ''' </summary>
    Public Shared Function XdataGet(ByVal EntObj As DBObject, ByVal AppNam As String, ByRef XdaTyp() As Short, ByRef XdaVal() As Object) As Boolean
        XdaTyp = Nothing : XdaVal = Nothing
        Using XdaBuf As ResultBuffer = EntObj.GetXDataForApplication(AppNam)
            If XdaBuf Is Nothing Then Return False
            Dim XdaArr() As TypedValue = XdaBuf.AsArray
            ReDim XdaTyp(XdaArr.Length - 1)
            ReDim XdaVal(XdaArr.Length - 1)
            For XdaIdx As Integer = 0 To XdaArr.Length - 1
                XdaTyp(XdaIdx) = XdaArr(XdaIdx).TypeCode
                XdaVal(XdaIdx) = XdaArr(XdaIdx).Value
            Next
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Writes xdata from parallel lists of codes and values; the first pair names the
    ''' application (1001), which must be registered.
    ''' </summary>
    Public Shared Sub XdataSet(ByVal EntObj As DBObject, ByVal XdaTyp As IList, ByVal XdaVal As IList)
        Using XdaBuf As New ResultBuffer
            For XdaIdx As Integer = 0 To XdaTyp.Count - 1
                XdaBuf.Add(New TypedValue(CInt(XdaTyp(XdaIdx)), XdaVal(XdaIdx)))
            Next
            If Not EntObj.IsWriteEnabled Then EntObj.UpgradeOpen()
            SupExtDatabase.RegAppAdd(EntObj.Database, CStr(XdaVal(0)))
            EntObj.XData = XdaBuf
        End Using
    End Sub

    ''' <summary>Removes the entity's xdata for the application.</summary>
    Public Shared Sub XdataDelete(ByVal EntObj As DBObject, ByVal AppNam As String)
        If EntObj.GetXDataForApplication(AppNam) Is Nothing Then Exit Sub
        If Not EntObj.IsWriteEnabled Then EntObj.UpgradeOpen()
        ' Xdata holding only the application's name removes that application's data.
        EntObj.XData = New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), AppNam))
    End Sub

    ''' <summary>The fields stored in the application's xdata as "NAME¦VALUE" strings.</summary>
    Public Shared Function GetExtended(ByVal EntObj As DBObject, Optional ByVal AppNam As String = "DSMW_XDATA") As Dictionary(Of String, String)
        Dim RetDic As New Dictionary(Of String, String)
        Using XdaBuf As ResultBuffer = EntObj.GetXDataForApplication(AppNam)
            If XdaBuf Is Nothing Then Return RetDic
            For Each XdaVal As TypedValue In XdaBuf
                If XdaVal.TypeCode <> DxfCode.ExtendedDataAsciiString Then Continue For
                Dim FldSpc As String = CStr(XdaVal.Value)
                Dim SepIdx As Integer = FldSpc.IndexOf(FldSep)
                If SepIdx <= 0 Then Continue For
                RetDic(FldSpc.Substring(0, SepIdx)) = FldSpc.Substring(SepIdx + 1)
            Next
        End Using
        Return RetDic
    End Function

    ''' <summary>Stores the fields as the application's xdata ("NAME¦VALUE" strings), registering the application.</summary>
    Public Shared Sub SetExtended(ByVal EntObj As DBObject, ByVal FldDic As IDictionary(Of String, String), ByVal AppNam As String)
        SupExtDatabase.RegAppAdd(If(EntObj.Database, SupExtDatabase.ActDbs()), AppNam) '< one not yet added goes to the active drawing
        Using XdaBuf As New ResultBuffer
            XdaBuf.Add(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), AppNam))
            For Each FldPar As KeyValuePair(Of String, String) In FldDic
                XdaBuf.Add(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), FldPar.Key & FldSep & FldPar.Value))
            Next
            If Not EntObj.IsWriteEnabled Then EntObj.UpgradeOpen()
            EntObj.XData = XdaBuf
        End Using
    End Sub

#End Region

End Class
