Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Helpers for the active drawing's groups. Objects are opened in the caller's transaction.
''' Called as SupExtGroup.Member; the forms called unqualified are in SupExtensions.
''' </summary>
Public NotInheritable Class SupExtGroup

    Private Sub New()
    End Sub

    Private Shared Function GroupDictionary(ByVal OpnMod As OpenMode) As DBDictionary
        Return CType(SupExtDatabase.ActDbs().GroupDictionaryId.GetObject(OpnMod), DBDictionary)
    End Function

    ''' <summary>The names of the groups, sorted.</summary>
    Public Shared Function GroupList() As List(Of String)
        Dim RetLst As New List(Of String)
        For Each GrpEnt As DBDictionaryEntry In GroupDictionary(OpenMode.ForRead)
            RetLst.Add(GrpEnt.Key)
        Next
        RetLst.Sort(StringComparer.OrdinalIgnoreCase)
        Return RetLst
    End Function

    ''' <summary>The group of the name, open for write, or Nothing when there is none.</summary>
    Public Shared Function GroupByName(ByVal GrpNam As String) As Group
        Dim GrpDic As DBDictionary = GroupDictionary(OpenMode.ForRead)
        If Not GrpDic.Contains(GrpNam) Then Return Nothing
        Return CType(GrpDic.GetAt(GrpNam).GetObject(OpenMode.ForWrite), Group)
    End Function

    ''' <summary>The group of the name, added (selectable, with the description) when missing; open for write.</summary>
    Public Shared Function GroupAdd(ByVal GrpNam As String, ByVal GrpDsc As String) As Group
        Dim OldGrp As Group = GroupByName(GrpNam)
        If OldGrp IsNot Nothing Then Return OldGrp
        Dim GrpDic As DBDictionary = GroupDictionary(OpenMode.ForWrite)
        Dim NewGrp As New Group(GrpDsc, True)
        GrpDic.SetAt(GrpNam, NewGrp)
        SupExtDatabase.ActDbs().TransactionManager.TopTransaction.AddNewlyCreatedDBObject(NewGrp, True)
        Return NewGrp
    End Function

    ''' <summary>A new anonymous group (selectable, with the description); open for write.</summary>
    Public Shared Function GroupAddAnon(ByVal GrpDsc As String) As Group
        Dim GrpDic As DBDictionary = GroupDictionary(OpenMode.ForWrite)
        Dim NewGrp As New Group(GrpDsc, True)
        GrpDic.SetAt("*", NewGrp)
        SupExtDatabase.ActDbs().TransactionManager.TopTransaction.AddNewlyCreatedDBObject(NewGrp, True)
        NewGrp.SetAnonymous()
        Return NewGrp
    End Function

    ''' <summary>True when the group dictionary holds the name.</summary>
    Public Shared Function Includes(ByVal GrpDic As DBDictionary, ByVal GrpNam As String) As Boolean
        Return GrpDic.Contains(GrpNam)
    End Function

    ''' <summary>The ids of the group's members.</summary>
    Public Shared Function ObjectIds(ByVal GrpObj As Group) As List(Of ObjectId)
        Return New List(Of ObjectId)(GrpObj.GetAllEntityIds)
    End Function

    ''' <summary>Appends the ids the group does not hold yet.</summary>
    Public Shared Sub AddObjectIds(ByVal GrpObj As Group, ByVal ObjIds As IEnumerable(Of ObjectId))
        If Not GrpObj.IsWriteEnabled Then GrpObj.UpgradeOpen()
        Dim HasIds As New HashSet(Of ObjectId)(GrpObj.GetAllEntityIds)
        For Each ObjOid As ObjectId In ObjIds
            If HasIds.Add(ObjOid) Then GrpObj.Append(ObjOid)
        Next
    End Sub

    ''' <summary>The ids of the groups that hold the object.</summary>
    Public Shared Function GroupOwnerIds(ByVal ObjOid As ObjectId) As List(Of ObjectId)
        Dim RetLst As New List(Of ObjectId)
        For Each GrpEnt As DBDictionaryEntry In GroupDictionary(OpenMode.ForRead)
            Dim GrpObj As Group = CType(GrpEnt.Value.GetObject(OpenMode.ForRead), Group)
            If GrpObj.Has(CType(ObjOid.GetObject(OpenMode.ForRead), Entity)) Then RetLst.Add(GrpEnt.Value)
        Next
        Return RetLst
    End Function

    ''' <summary>The names of the groups that hold the object.</summary>
    Public Shared Function GroupOwners(ByVal ObjOid As ObjectId) As List(Of String)
        Dim RetLst As New List(Of String)
        For Each GrpOid As ObjectId In GroupOwnerIds(ObjOid)
            RetLst.Add(CType(GrpOid.GetObject(OpenMode.ForRead), Group).Name)
        Next
        Return RetLst
    End Function

End Class
