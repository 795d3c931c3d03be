Imports System.Math
Imports System.Globalization

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Helpers for block references: attribute values, dynamic block properties, moving, and
''' their geometry as polylines. Called as SupExtBlockRef.Member; the forms called unqualified
''' or as extensions are in SupExtensions.
''' </summary>
Public NotInheritable Class SupExtBlockRef

    Private Sub New()
    End Sub

    ''' <summary>The attribute values by tag (tags as stored, looked up without regard to case).</summary>
    Public Shared Function GetAttributes(ByVal BlkRef As BlockReference) As Dictionary(Of String, String)
        Dim RetDic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each AttOid As ObjectId In BlkRef.AttributeCollection
            Dim AttRef As AttributeReference = CType(AttOid.GetObject(OpenMode.ForRead), AttributeReference)
            RetDic(AttRef.Tag) = AttRef.TextString
        Next
        Return RetDic
    End Function

    ''' <summary>Sets the attributes whose tags the dictionary names (without regard to case); others stay.</summary>
    Public Shared Sub SetAttributes(ByVal BlkRef As BlockReference, ByVal AttDic As IDictionary(Of String, String))
        If AttDic Is Nothing Then Exit Sub
        Dim UseDic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each AttPar As KeyValuePair(Of String, String) In AttDic
            UseDic(AttPar.Key) = AttPar.Value
        Next
        For Each AttOid As ObjectId In BlkRef.AttributeCollection
            Dim AttRef As AttributeReference = CType(AttOid.GetObject(OpenMode.ForRead), AttributeReference)
            If UseDic.ContainsKey(AttRef.Tag) Then
                AttRef.UpgradeOpen()
                AttRef.TextString = UseDic(AttRef.Tag)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Turns the attributes that would read upside down (rotation between 90 and 270 degrees) by
    ''' 180 degrees about their middle, so they read from below or from the right.
    ''' </summary>
    Public Shared Sub AttrOrient(ByVal BlkRef As BlockReference)
        For Each AttOid As ObjectId In BlkRef.AttributeCollection
            Dim AttRef As AttributeReference = CType(AttOid.GetObject(OpenMode.ForRead), AttributeReference)
            Dim AttAng As Double = AttRef.Rotation Mod (2 * PI)
            If AttAng < 0 Then AttAng += 2 * PI
            If AttAng > PI / 2 + 0.000001 AndAlso AttAng <= 3 * PI / 2 + 0.000001 Then
                AttRef.UpgradeOpen()
                Dim AttExt As Extents3d = AttRef.GeometricExtents
                AttRef.TransformBy(Matrix3d.Rotation(PI, AttRef.Normal, SupExtExtents3d.Center(AttExt)))
            End If
        Next
    End Sub

    ''' <summary>The dynamic block properties by name, their values as text (empty for a plain block).</summary>
    Public Shared Function GetProperties(ByVal BlkRef As BlockReference) As Dictionary(Of String, String)
        Dim RetDic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        If Not BlkRef.IsDynamicBlock Then Return RetDic
        For Each DynPrp As DynamicBlockReferenceProperty In BlkRef.DynamicBlockReferencePropertyCollection
            RetDic(DynPrp.PropertyName) = System.Convert.ToString(DynPrp.Value, CultureInfo.InvariantCulture)
        Next
        Return RetDic
    End Function

    ''' <summary>Sets the dynamic block properties the dictionary names, each value converted to the property's type.</summary>
    Public Shared Sub SetProperties(ByVal BlkRef As BlockReference, ByVal PrpDic As IDictionary(Of String, String))
        If Not BlkRef.IsDynamicBlock Then Exit Sub
        For Each DynPrp As DynamicBlockReferenceProperty In BlkRef.DynamicBlockReferencePropertyCollection
            If DynPrp.ReadOnly Then Continue For
            Dim NewVal As String = Nothing
            For Each PrpPar As KeyValuePair(Of String, String) In PrpDic
                If PrpPar.Key.Equals(DynPrp.PropertyName, StringComparison.OrdinalIgnoreCase) Then NewVal = PrpPar.Value
            Next
            If NewVal Is Nothing Then Continue For
            Dim OldVal As Object = DynPrp.Value
            If OldVal Is Nothing OrElse TypeOf OldVal Is String Then
                DynPrp.Value = NewVal
            Else
                DynPrp.Value = System.Convert.ChangeType(NewVal, OldVal.GetType, CultureInfo.InvariantCulture)
            End If
        Next
    End Sub

    ''' <summary>Moves the reference (with its attributes) so it is inserted at the point.</summary>
    Public Shared Sub MoveTo(ByVal BlkRef As BlockReference, ByVal NewPos As Point3d)
        If Not BlkRef.IsWriteEnabled Then BlkRef.UpgradeOpen()
        BlkRef.TransformBy(Matrix3d.Displacement(NewPos - BlkRef.Position))
    End Sub

    ''' <summary>
    ''' The reference's curves as polylines (new, not in a drawing), joined where they meet end to
    ''' end; with SubBlk the nested blocks are taken apart too.
    ''' </summary>
    Public Shared Function ToPolylines(ByVal BlkRef As BlockReference, ByVal SubBlk As Boolean) As List(Of Polyline)
        Dim CrvLst As New List(Of Curve)
        CollectCurves(BlkRef, SubBlk, CrvLst)
        Dim RetLst As List(Of Polyline) = SupExtPolyline.JoinCurves(CrvLst.Where(Function(C) TypeOf C Is Line OrElse TypeOf C Is Arc OrElse TypeOf C Is Polyline))
        ' Curves that do not join (circles, splines, 3d polylines) become polylines through their points.
        For Each CrvObj As Curve In CrvLst.Where(Function(C) Not (TypeOf C Is Line OrElse TypeOf C Is Arc OrElse TypeOf C Is Polyline))
            Dim CrvPln As Polyline = SupExtPoint3d.ToPolyline(SupExtEntity.Points(CrvObj, 0))
            If CrvObj.Closed OrElse TypeOf CrvObj Is Circle Then CrvPln.Closed = True
            RetLst.Add(CrvPln)
        Next
        For Each CrvObj As Curve In CrvLst
            CrvObj.Dispose()
        Next
        Return RetLst
    End Function

    Private Shared Sub CollectCurves(ByVal BlkRef As BlockReference, ByVal SubBlk As Boolean, ByVal CrvLst As List(Of Curve))
        Dim ExpCol As New DBObjectCollection
        BlkRef.Explode(ExpCol)
        For Each ExpObj As DBObject In ExpCol
            If TypeOf ExpObj Is Curve Then
                CrvLst.Add(CType(ExpObj, Curve))
            ElseIf SubBlk AndAlso TypeOf ExpObj Is BlockReference Then
                CollectCurves(CType(ExpObj, BlockReference), True, CrvLst)
                ExpObj.Dispose()
            Else
                ExpObj.Dispose()
            End If
        Next
    End Sub

End Class
