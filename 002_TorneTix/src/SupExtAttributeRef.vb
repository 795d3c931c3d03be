Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>Helpers for attribute references.</summary>
Public NotInheritable Class SupExtAttributeRef

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Points the attribute's field at its block reference (the ?BlockRefId placeholder its
    ''' definition carries) and evaluates it.
    ''' </summary>
    Public Shared Sub FieldUpdate(ByVal AttRef As AttributeReference, ByVal BlkOid As ObjectId)
        If Not AttRef.HasFields Then Exit Sub
        Dim OldFld As Field = CType(AttRef.GetField().GetObject(OpenMode.ForRead), Field)
        Dim FldCod As String = OldFld.GetFieldCode()
        If FldCod.Contains("?BlockRefId") Then
            If Not AttRef.IsWriteEnabled Then AttRef.UpgradeOpen()
            Dim NewFld As New Field(FldCod.Replace("?BlockRefId", SupExtObjectId.AsString(BlkOid)), True)
            NewFld.Evaluate()
            AttRef.SetField(NewFld)
            AttRef.Database.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(NewFld, True)
        Else
            OldFld.UpgradeOpen()
            OldFld.Evaluate()
        End If
    End Sub

End Class
