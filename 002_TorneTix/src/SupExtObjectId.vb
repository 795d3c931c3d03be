Imports System.Globalization

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Helpers for object ids: lists and collections of them, handles, and joining picked curves.
''' Called as SupExtObjectId.Member; the forms called unqualified or as extensions are in
''' SupExtensions.
''' </summary>
Public NotInheritable Class SupExtObjectId

    Private Sub New()
    End Sub

    ''' <summary>Two ids kept together, e.g. a block and the line drawn for it.</summary>
    Public Class ObjectIdPair
        Public Property Item1 As ObjectId
        Public Property Item2 As ObjectId
        Public Sub New()
        End Sub
        Public Sub New(ByVal OidOne As ObjectId, ByVal OidTwo As ObjectId)
            Item1 = OidOne
            Item2 = OidTwo
        End Sub
    End Class

    ''' <summary>Adds the id when the list does not hold it yet.</summary>
    Public Shared Sub CheckAdd(ByVal OidLst As IList(Of ObjectId), ByVal NewOid As ObjectId)
        If Not OidLst.Contains(NewOid) Then OidLst.Add(NewOid)
    End Sub

    ''' <summary>Adds the id when the collection does not hold it yet.</summary>
    Public Shared Sub CheckAdd(ByVal OidCol As ObjectIdCollection, ByVal NewOid As ObjectId)
        If Not OidCol.Contains(NewOid) Then OidCol.Add(NewOid)
    End Sub

    ''' <summary>Removes repeated ids, keeping the first of each.</summary>
    Public Shared Sub PurgeDups(ByVal OidLst As List(Of ObjectId))
        Dim KepLst As List(Of ObjectId) = OidLst.Distinct.ToList
        OidLst.Clear()
        OidLst.AddRange(KepLst)
    End Sub

    ''' <summary>The ids as an ObjectIdCollection.</summary>
    Public Shared Function ToCollection(ByVal OidLst As IEnumerable(Of ObjectId)) As ObjectIdCollection
        Return New ObjectIdCollection(OidLst.ToArray)
    End Function

    ''' <summary>A list holding the one id.</summary>
    Public Shared Function ToList(ByVal UseOid As ObjectId) As List(Of ObjectId)
        Return New List(Of ObjectId) From {UseOid}
    End Function

    ''' <summary>The ids of the collection as a list.</summary>
    Public Shared Function ToList(ByVal OidCol As ObjectIdCollection) As List(Of ObjectId)
        Return OidCol.Cast(Of ObjectId).ToList
    End Function

    ''' <summary>The id as text, the number a field code's _ObjId takes.</summary>
    Public Shared Function AsString(ByVal UseOid As ObjectId) As String
        Return UseOid.ToString.Replace("(", "").Replace(")", "")
    End Function

    ''' <summary>The object's handle in hexadecimal.</summary>
    Public Shared Function HandleString(ByVal UseOid As ObjectId) As String
        Return UseOid.Handle.Value.ToString("X")
    End Function

    ''' <summary>A handle written in hexadecimal as a number.</summary>
    Public Shared Function ObjHnd2Dec(ByVal HndStr As String) As Long
        Return Long.Parse(HndStr.Trim, NumberStyles.HexNumber, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The id in the active drawing of a value that names an object in any of the usual ways: an
    ''' ObjectId, a Handle, a handle number or a hexadecimal handle text. Null when there is none.
    ''' </summary>
    Public Shared Function ObjMix2Oid(ByVal ObjVal As Object) As ObjectId
        If ObjVal Is Nothing Then Return ObjectId.Null
        If TypeOf ObjVal Is ObjectId Then Return CType(ObjVal, ObjectId)
        Dim HndVal As Long
        If TypeOf ObjVal Is Handle Then
            HndVal = CType(ObjVal, Handle).Value
        ElseIf TypeOf ObjVal Is Long OrElse TypeOf ObjVal Is Integer Then
            HndVal = CLng(ObjVal)
        Else
            Dim HndStr As String = CStr(ObjVal).Trim
            If HndStr.Length = 0 OrElse Not Long.TryParse(HndStr, NumberStyles.HexNumber, CultureInfo.InvariantCulture, HndVal) Then Return ObjectId.Null
        End If
        Dim RetOid As ObjectId = ObjectId.Null
        SupExtDatabase.ActDbs().TryGetObjectId(New Handle(HndVal), RetOid)
        Return RetOid
    End Function

    ''' <summary>
    ''' One polyline (not in a drawing) made of the picked lines, arcs and polylines, joined end
    ''' to end in the order they connect, starting from the first; closed when it returns to its
    ''' start.
    ''' </summary>
    Public Shared Function ToPolyline(ByVal ObjIds As IEnumerable(Of ObjectId)) As Polyline
        ' Each piece is a run of vertices with the bulge of the segment leaving each vertex.
        Dim PceLst As New List(Of List(Of KeyValuePair(Of Point3d, Double)))
        Using Trn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
            For Each ObjOid As ObjectId In ObjIds
                Dim EntObj As DBObject = Trn.GetObject(ObjOid, OpenMode.ForRead)
                Dim PceVtx As New List(Of KeyValuePair(Of Point3d, Double))
                If TypeOf EntObj Is Line Then
                    PceVtx.Add(New KeyValuePair(Of Point3d, Double)(CType(EntObj, Line).StartPoint, 0))
                    PceVtx.Add(New KeyValuePair(Of Point3d, Double)(CType(EntObj, Line).EndPoint, 0))
                ElseIf TypeOf EntObj Is Arc Then
                    Dim ArcObj As Arc = CType(EntObj, Arc)
                    Dim IncAng As Double = ArcObj.EndAngle - ArcObj.StartAngle
                    If IncAng < 0 Then IncAng += 2 * Math.PI
                    PceVtx.Add(New KeyValuePair(Of Point3d, Double)(ArcObj.StartPoint, Math.Tan(IncAng / 4)))
                    PceVtx.Add(New KeyValuePair(Of Point3d, Double)(ArcObj.EndPoint, 0))
                ElseIf TypeOf EntObj Is Polyline Then
                    Dim PlnObj As Polyline = CType(EntObj, Polyline)
                    For VtxIdx As Integer = 0 To PlnObj.NumberOfVertices - 1
                        PceVtx.Add(New KeyValuePair(Of Point3d, Double)(PlnObj.GetPoint3dAt(VtxIdx), PlnObj.GetBulgeAt(VtxIdx)))
                    Next
                    If PlnObj.Closed Then PceVtx.Add(New KeyValuePair(Of Point3d, Double)(PlnObj.GetPoint3dAt(0), 0))
                End If
                If PceVtx.Count > 1 Then PceLst.Add(PceVtx)
            Next
            Trn.Commit()
        End Using
        Dim RetPln As New Polyline
        If PceLst.Count = 0 Then Return RetPln
        Dim ChnVtx As List(Of KeyValuePair(Of Point3d, Double)) = PceLst(0)
        PceLst.RemoveAt(0)
        Do While PceLst.Count > 0
            Dim EndPnt As Point3d = ChnVtx(ChnVtx.Count - 1).Key
            Dim FndIdx As Integer = -1
            Dim FndRev As Boolean = False
            For PceIdx As Integer = 0 To PceLst.Count - 1
                If PceLst(PceIdx)(0).Key.IsEqualTo(EndPnt) Then FndIdx = PceIdx : Exit For
                If PceLst(PceIdx)(PceLst(PceIdx).Count - 1).Key.IsEqualTo(EndPnt) Then FndIdx = PceIdx : FndRev = True : Exit For
            Next
            If FndIdx < 0 Then Exit Do
            Dim AddVtx As List(Of KeyValuePair(Of Point3d, Double)) = PceLst(FndIdx)
            PceLst.RemoveAt(FndIdx)
            If FndRev Then AddVtx = ReversePiece(AddVtx)
            ChnVtx.RemoveAt(ChnVtx.Count - 1)
            ChnVtx.AddRange(AddVtx)
        Loop
        Dim IsCls As Boolean = ChnVtx.Count > 2 AndAlso ChnVtx(0).Key.IsEqualTo(ChnVtx(ChnVtx.Count - 1).Key)
        If IsCls Then ChnVtx.RemoveAt(ChnVtx.Count - 1)
        For VtxIdx As Integer = 0 To ChnVtx.Count - 1
            RetPln.AddVertexAt(VtxIdx, SupExtPoint3d.To2D(ChnVtx(VtxIdx).Key), ChnVtx(VtxIdx).Value, 0, 0)
        Next
        RetPln.Elevation = ChnVtx(0).Key.Z
        RetPln.Closed = IsCls
        Return RetPln
    End Function

    '   a run of vertices walked the other way: the bulges move to the other end of their segment and change sign
    Private Shared Function ReversePiece(ByVal PceVtx As List(Of KeyValuePair(Of Point3d, Double))) As List(Of KeyValuePair(Of Point3d, Double))
        Dim RetLst As New List(Of KeyValuePair(Of Point3d, Double))
        For VtxIdx As Integer = PceVtx.Count - 1 To 0 Step -1
            Dim BlgVal As Double = If(VtxIdx > 0, -PceVtx(VtxIdx - 1).Value, 0)
            RetLst.Add(New KeyValuePair(Of Point3d, Double)(PceVtx(VtxIdx).Key, BlgVal))
        Next
        Return RetLst
    End Function

End Class
