Imports System.Math

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Helpers for texts and mtexts: their frames, fields, clusters and conversion. Called as
''' SupExtText.Member; the forms called unqualified or as extensions are in SupExtensions.
''' </summary>
Public NotInheritable Class SupExtText

    Private Sub New()
    End Sub

    ''' <summary>The four corners of the text's frame, counterclockwise from the lower left, turned with the text.</summary>
    Public Shared Function Boundary(ByVal TxtObj As DBText) As List(Of Point3d)
        Return FrameOf(TxtObj, TxtObj.Position, TxtObj.Rotation)
    End Function

    ''' <summary>The four corners of the mtext's frame, counterclockwise from the lower left, turned with the text.</summary>
    Public Shared Function Boundary(ByVal MtxObj As MText) As List(Of Point3d)
        Return FrameOf(MtxObj, MtxObj.Location, MtxObj.Rotation)
    End Function

    '   the extents of the entity laid level about BasPnt, turned back by RotAng
    Private Shared Function FrameOf(ByVal EntObj As Entity, ByVal BasPnt As Point3d, ByVal RotAng As Double) As List(Of Point3d)
        Dim UndRot As Matrix3d = Matrix3d.Rotation(-RotAng, Vector3d.ZAxis, BasPnt)
        Dim ExtBox As Extents3d
        Using LvlEnt As Entity = EntObj.GetTransformedCopy(UndRot)
            ExtBox = LvlEnt.GeometricExtents
        End Using
        Dim RedRot As Matrix3d = Matrix3d.Rotation(RotAng, Vector3d.ZAxis, BasPnt)
        Dim UseElv As Double = BasPnt.Z
        Return SupExtExtents3d.Points2D(ExtBox).Select(Function(P) New Point3d(P.X, P.Y, UseElv).TransformBy(RedRot)).ToList
    End Function

    ''' <summary>An mtext (new, not in a drawing) with the text's string, place, height, rotation, style and layer.</summary>
    Public Shared Function ToMtext(ByVal TxtObj As DBText) As MText
        Dim RetMtx As New MText
        RetMtx.SetPropertiesFrom(TxtObj)
        RetMtx.Contents = TxtObj.TextString
        RetMtx.Location = TxtObj.Position
        RetMtx.TextHeight = TxtObj.Height
        RetMtx.Rotation = TxtObj.Rotation
        RetMtx.TextStyleId = TxtObj.TextStyleId
        RetMtx.Attachment = AttachmentPoint.BottomLeft
        Return RetMtx
    End Function

    ''' <summary>The mtext's frame as a closed polyline (new, not in a drawing), in a list.</summary>
    Public Shared Function ToPolylines(ByVal MtxObj As MText) As List(Of Polyline)
        Dim FrmPts As List(Of Point3d) = Boundary(MtxObj)
        Dim FrmPln As New Polyline
        For PntIdx As Integer = 0 To FrmPts.Count - 1
            FrmPln.AddVertexAt(PntIdx, SupExtPoint3d.To2D(FrmPts(PntIdx)), 0, 0, 0)
        Next
        FrmPln.Elevation = MtxObj.Location.Z
        FrmPln.Closed = True
        Return New List(Of Polyline) From {FrmPln}
    End Function

    ''' <summary>The field codes the mtext holds (empty when it has none).</summary>
    Public Shared Function FieldStrings(ByVal MtxObj As MText) As List(Of String)
        Dim RetLst As New List(Of String)
        If Not MtxObj.HasFields Then Return RetLst
        Dim FldObj As Field = CType(MtxObj.GetField().GetObject(OpenMode.ForRead), Field)
        RetLst.Add(FldObj.GetFieldCode())
        Return RetLst
    End Function

    ''' <summary>Evaluates the fields of the entity again, so they show current values.</summary>
    Public Shared Sub FieldUpdate(ByVal EntObj As Entity)
        If Not EntObj.HasFields Then Exit Sub
        Dim FldObj As Field = CType(EntObj.GetField().GetObject(OpenMode.ForWrite), Field)
        FldObj.Evaluate()
    End Sub

    ''' <summary>
    ''' Groups the texts into clusters: two texts join one cluster when their frames come within
    ''' GapFac times the larger text height of each other.
    ''' </summary>
    Public Shared Function MultipleClusters(ByVal TxtIds As IList(Of ObjectId), ByVal GapFac As Double) As List(Of List(Of ObjectId))
        Dim ExtLst As New List(Of Extents3d)
        Dim HgtLst As New List(Of Double)
        Using Trn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
            For Each TxtOid As ObjectId In TxtIds
                Dim EntObj As Entity = CType(Trn.GetObject(TxtOid, OpenMode.ForRead), Entity)
                ExtLst.Add(EntObj.GeometricExtents)
                If TypeOf EntObj Is DBText Then
                    HgtLst.Add(CType(EntObj, DBText).Height)
                ElseIf TypeOf EntObj Is MText Then
                    HgtLst.Add(CType(EntObj, MText).TextHeight)
                Else
                    HgtLst.Add(0)
                End If
            Next
            Trn.Commit()
        End Using
        ' Union-find over the pairs that come close enough.
        Dim ParIdx(TxtIds.Count - 1) As Integer
        For TxtIdx As Integer = 0 To TxtIds.Count - 1
            ParIdx(TxtIdx) = TxtIdx
        Next
        Dim RootOf = Function(StrIdx As Integer) As Integer
                         Dim CurIdx As Integer = StrIdx
                         While ParIdx(CurIdx) <> CurIdx
                             CurIdx = ParIdx(CurIdx)
                         End While
                         Return CurIdx
                     End Function
        For OneIdx As Integer = 0 To TxtIds.Count - 1
            For TwoIdx As Integer = OneIdx + 1 To TxtIds.Count - 1
                Dim GapAlw As Double = GapFac * Max(HgtLst(OneIdx), HgtLst(TwoIdx))
                If SupExtExtents3d.Overlaps(SupExtExtents3d.ExpandBy(ExtLst(OneIdx), GapAlw), ExtLst(TwoIdx), True) Then
                    ParIdx(RootOf(TwoIdx)) = RootOf(OneIdx)
                End If
            Next
        Next
        Dim GrpDic As New Dictionary(Of Integer, List(Of ObjectId))
        For TxtIdx As Integer = 0 To TxtIds.Count - 1
            Dim RotIdx As Integer = RootOf(TxtIdx)
            If Not GrpDic.ContainsKey(RotIdx) Then GrpDic.Add(RotIdx, New List(Of ObjectId))
            GrpDic(RotIdx).Add(TxtIds(TxtIdx))
        Next
        Return GrpDic.Values.ToList
    End Function

End Class
