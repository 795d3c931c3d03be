Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Position markers: inserts of the block POSITIONMARKER in model space (the name the selection
''' filters of the projection tools look for), carrying a label (TxtStr) and a note (NotStr) as the
''' attributes TEXT and NOTES. The block is defined on first use: a small circle with a cross.
''' </summary>
Public NotInheritable Class GeoMarker

    Private Sub New()
    End Sub

    Public Const MrkBlk As String = "POSITIONMARKER"
    Private Const TxtTag As String = "TEXT"
    Private Const NotTag As String = "NOTES"

    Public Structure MarkerData
        Public InsPnt As Point3d
        Public TxtStr As String
        Public NotStr As String
    End Structure

    ''' <summary>
    ''' Inserts a marker at MrkDat.InsPnt in the active drawing's model space and returns its id.
    ''' Runs in the caller's transaction when there is one.
    ''' </summary>
    Public Shared Function Add(ByVal MrkDat As MarkerData) As ObjectId
        Dim ActDbs As Database = SupExtDatabase.ActDbs()
        Dim OwnTrn As Boolean = ActDbs.TransactionManager.TopTransaction Is Nothing
        Dim CurTrn As Transaction = If(OwnTrn, ActDbs.TransactionManager.StartTransaction, ActDbs.TransactionManager.TopTransaction)
        Try
            Dim BlkTbl As BlockTable = CType(CurTrn.GetObject(ActDbs.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim BlkOid As ObjectId = MarkerBlock(ActDbs, CurTrn, BlkTbl)
            Dim ModSpc As BlockTableRecord = CType(CurTrn.GetObject(BlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim MrkRef As New BlockReference(MrkDat.InsPnt, BlkOid)
            MrkRef.SetDatabaseDefaults()
            Dim MrkOid As ObjectId = ModSpc.AppendEntity(MrkRef)
            CurTrn.AddNewlyCreatedDBObject(MrkRef, True)
            Dim BlkDef As BlockTableRecord = CType(CurTrn.GetObject(BlkOid, OpenMode.ForRead), BlockTableRecord)
            For Each DefOid As ObjectId In BlkDef
                Dim AttDef As AttributeDefinition = TryCast(CurTrn.GetObject(DefOid, OpenMode.ForRead), AttributeDefinition)
                If AttDef Is Nothing Then Continue For
                Dim AttRef As New AttributeReference()
                AttRef.SetAttributeFromBlock(AttDef, MrkRef.BlockTransform)
                AttRef.TextString = If(AttDef.Tag = TxtTag, If(MrkDat.TxtStr, ""), If(MrkDat.NotStr, ""))
                MrkRef.AttributeCollection.AppendAttribute(AttRef)
                CurTrn.AddNewlyCreatedDBObject(AttRef, True)
            Next
            If OwnTrn Then CurTrn.Commit()
            Return MrkOid
        Finally
            If OwnTrn Then CurTrn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Position, label and note of the marker MrkOid.
    ''' </summary>
    Public Shared Function GetData(ByVal MrkOid As ObjectId) As MarkerData
        Dim MrkDat As New MarkerData With {.TxtStr = "", .NotStr = ""}
        Dim MrkRef As BlockReference = TryCast(MrkOid.GetObject(OpenMode.ForRead), BlockReference)
        If MrkRef Is Nothing Then Return MrkDat
        MrkDat.InsPnt = MrkRef.Position
        For Each AttOid As ObjectId In MrkRef.AttributeCollection
            Dim AttRef As AttributeReference = CType(AttOid.GetObject(OpenMode.ForRead), AttributeReference)
            If AttRef.Tag = TxtTag Then MrkDat.TxtStr = AttRef.TextString
            If AttRef.Tag = NotTag Then MrkDat.NotStr = AttRef.TextString
        Next
        Return MrkDat
    End Function

    ' The marker block's id; defined here when the drawing lacks it.
    Private Shared Function MarkerBlock(ByVal ActDbs As Database, ByVal CurTrn As Transaction, ByVal BlkTbl As BlockTable) As ObjectId
        If BlkTbl.Has(MrkBlk) Then Return BlkTbl(MrkBlk)
        BlkTbl.UpgradeOpen()
        Dim BlkDef As New BlockTableRecord()
        BlkDef.Name = MrkBlk
        Dim BlkOid As ObjectId = BlkTbl.Add(BlkDef)
        CurTrn.AddNewlyCreatedDBObject(BlkDef, True)
        Dim SymSiz As Double = If(ActDbs.Textsize > 0, ActDbs.Textsize, 1.0)
        Dim MrkCir As New Circle(Point3d.Origin, Vector3d.ZAxis, SymSiz / 2.0)
        Dim MrkLn1 As New Line(New Point3d(-SymSiz, 0, 0), New Point3d(SymSiz, 0, 0))
        Dim MrkLn2 As New Line(New Point3d(0, -SymSiz, 0), New Point3d(0, SymSiz, 0))
        For Each MrkEnt As Entity In New Entity() {MrkCir, MrkLn1, MrkLn2}
            BlkDef.AppendEntity(MrkEnt)
            CurTrn.AddNewlyCreatedDBObject(MrkEnt, True)
        Next
        Dim TxtDef As New AttributeDefinition(New Point3d(SymSiz, SymSiz / 2.0, 0), "", TxtTag, "Label", ObjectId.Null)
        TxtDef.Height = SymSiz
        Dim NotDef As New AttributeDefinition(New Point3d(SymSiz, -SymSiz * 1.5, 0), "", NotTag, "Notes", ObjectId.Null)
        NotDef.Height = SymSiz * 0.75
        For Each AttDef As AttributeDefinition In New AttributeDefinition() {TxtDef, NotDef}
            BlkDef.AppendEntity(AttDef)
            CurTrn.AddNewlyCreatedDBObject(AttDef, True)
        Next
        Return BlkOid
    End Function

End Class
