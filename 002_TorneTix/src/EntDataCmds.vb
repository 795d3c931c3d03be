' Provides editor commands that work on drawing entities and keep the per-table data attached to
' them, using the helpers TableList, GetDataDict, SetDataDict, CopyData and TableRemove. Each
' command prompts on the active editor and stops when a prompt returns a status other than OK. It
' then does its database work inside one transaction. Break and Explode replace an entity with new
' pieces appended to model space and copy the source's table data onto each piece before the
' original is erased. Copy and Delete transfer or clear that data, and Elevate turns a chosen
' field into an elevation. FindValue and Highlight only evaluate the data to select or highlight
' objects.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Data

Public Module EntDataCmds

    ''' <summary>
    ''' Splits a selected curve at one or two picked points and replaces it in model space with the
    ''' resulting pieces, each carrying copies of the original's table data.
    ''' </summary>
    Public Sub Break()
        SetCommandHelp(ActEdt, "")
        Dim OEnt As New PromptEntityOptions(vbLf & "DS> Select Object to Break:")
        OEnt.SetRejectMessage(vbLf & "DS> Selection Error !")
        Dim OEntR As PromptEntityResult = ActEdt.GetEntity(OEnt)
        If OEntR.Status <> PromptStatus.OK Then Exit Sub
        ' The transaction is committed on every path that reaches its end, including the non-curve
        ' branch and the branch where an exception was caught.
        Using OpenTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim OBTR As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            Dim OEnt1 As Entity = OEntR.ObjectId.GetObject(OpenMode.ForWrite)
            ' Only Curve-derived entities can be split; any other entity type falls through to the
            ' message branch.
            Dim OCur As Curve = TryCast(OEnt1, Curve)
            If OCur IsNot Nothing Then
                Dim OPoi1 As New PromptPointOptions(vbCrLf & "DS> First Break Point:")
                Dim OPoV1 As PromptPointResult = ActEdt.GetPoint(OPoi1)
                If OPoV1.Status = PromptStatus.OK Then
                    Dim OPoi2 As New PromptPointOptions(vbCrLf & "DS> Second Break Point:")
                    Dim OPoV2 As PromptPointResult = ActEdt.GetPoint(OPoi2)
                    If OPoV2.Status = PromptStatus.OK Then
                        Try
                            ' Table names are read before the curve is split and erased, because
                            ' the later GetDataDict calls still read from the original object id.
                            Dim OLstT As List(Of String) = TableList(OEntR.ObjectId)
                            ' Each pick is projected onto the curve without extending it, so a
                            ' pick beside the object still yields a point lying on it.
                            Dim OPnt1 As Point3d = OCur.GetClosestPointTo(OPoV1.Value, False)
                            Dim OPnt2 As Point3d = OCur.GetClosestPointTo(OPoV2.Value, False)
                            Dim OPtC As New Point3dCollection
                            OPtC.Add(OPnt1)
                            ' If both picks project to the same point, only one split point is
                            ' passed. Two distinct points inside an open curve give three pieces.
                            If OPnt1.Equals(OPnt2) = False Then OPtC.Add(OPnt2)
                            Dim ODBC As DBObjectCollection = OCur.GetSplitCurves(OPtC)
                            If ODBC.Count > 0 Then
                                For Each ODBO As DBObject In ODBC
                                    ' A piece must be appended and registered with the transaction
                                    ' before its ObjectId can be handed to SetDataDict.
                                    OBTR.AppendEntity(ODBO)
                                    OpenTrans.AddNewlyCreatedDBObject(ODBO, True)
                                    For Each OTab As String In OLstT
                                        Dim ODic As Dictionary(Of String, String) = GetDataDict(OEntR.ObjectId, OTab)
                                        SetDataDict(ODBO.ObjectId, OTab, ODic)
                                    Next
                                Next
                            End If
                            ' The original is erased once its data has been copied to the pieces,
                            ' and also when GetSplitCurves returned no pieces.
                            OCur.Erase()
                            OCur.Dispose()
                        Catch ex As System.Exception
                        End Try
                    End If
                End If
            Else
                EchoString(ActEdt, "DS> Selected object is not linear !!!", True)
            End If
            OpenTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Copies table data from one source object onto every object in a second selection.
    ''' </summary>
    Public Sub Copy()
        SetCommandHelp(ActEdt, "")
        Dim OEnt As New PromptEntityOptions(vbLf & "DS> Select Source Object:")
        Dim OEntR As PromptEntityResult = ActEdt.GetEntity(OEnt)
        If OEntR.Status <> PromptStatus.OK Then Exit Sub
        ActEdt.WriteMessage(vbLf & "DS> Select Target Objects ...")
        Dim OTVLst As New List(Of TypedValue)
        ' A start code of "*" matches any entity type, so this filter admits every selected
        ' object; the other commands use the same filter.
        OTVLst.Add(New TypedValue(DxfCode.Start, "*"))
        Dim OSelF As New SelectionFilter(OTVLst.ToArray)
        Dim OSelR As PromptSelectionResult = ActEdt.GetSelection(OSelF)
        If OSelR.Status <> PromptStatus.OK Then Exit Sub
        Using OpenTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each OTarId As ObjectId In OSelR.Value.GetObjectIds
                CopyData(OEntR.ObjectId, OTarId)
            Next
            OpenTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Clears table data on the selected objects, either by removing whole tables or by blanking
    ''' every value.
    ''' </summary>
    Public Sub Delete()
        SetCommandHelp(ActEdt, "")
        Dim OLayCmd As String = "EntDatDel"
        ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")
        Dim OTVLst As New List(Of TypedValue)
        OTVLst.Add(New TypedValue(DxfCode.Start, "*"))
        Dim OSelF As New SelectionFilter(OTVLst.ToArray)
        Dim OSelR As PromptSelectionResult = ActEdt.GetSelection(OSelF)
        If OSelR.Status <> PromptStatus.OK Then Exit Sub
        Dim OKeyO As New PromptKeywordOptions(vbCrLf & "DS> Remove Field Names:")
        OKeyO.Keywords.Add("Yes")
        OKeyO.Keywords.Add("No")
        ' The default answer is read from the registry under MapWorks/EntDatDel/RemFld, falling
        ' back to "No". The reply is written back below, so the next run offers the last choice.
        OKeyO.Keywords.Default = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", OLayCmd, "RemFld", "No"))
        Dim OKeyR As PromptResult = ActEdt.GetKeywords(OKeyO)
        If OKeyR.Status <> PromptStatus.OK Then Exit Sub
        Dim OIndx As Int32 = 0
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", OLayCmd, "RemFld", OKeyR.StringResult)
        Using OpenTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each OEntId As ObjectId In OSelR.Value.GetObjectIds
                Dim OLstT As List(Of String) = TableList(OEntId)
                For Each OTab As String In OLstT
                    Dim ODic As Dictionary(Of String, String) = GetDataDict(OEntId, OTab)
                    ' "Yes" removes the table from the object; "No" keeps every field name but
                    ' writes an empty string as its value.
                    If OKeyR.StringResult = "Yes" Then
                        TableRemove(OTab, OEntId)
                    ElseIf OKeyR.StringResult = "No" Then
                        Dim ONDic As New Dictionary(Of String, String)
                        For Each ODCP As KeyValuePair(Of String, String) In ODic
                            ONDic.Add(ODCP.Key, "")
                        Next
                        SetDataDict(OEntId, OTab, ONDic)
                    End If
                    ' The counter advances once per table per object, so an object carrying two
                    ' tables adds 2 to the echoed total.
                    OIndx = OIndx + 1
                Next
            Next
            OpenTrans.Commit()
        End Using
        EchoString(ActEdt(), "DS> Object data modified on " & OIndx.ToString & " objects.", True)
    End Sub

    ''' <summary>
    ''' Sets the elevation of selected objects from a numeric field chosen from the first table's
    ''' field list.
    ''' </summary>
    Public Sub Elevate()
        SetCommandHelp(ActEdt, "")
        ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")
        Dim OTVLst As New List(Of TypedValue)
        OTVLst.Add(New TypedValue(DxfCode.Start, "*"))
        Dim OSelF As New SelectionFilter(OTVLst.ToArray)
        Dim OSelR As PromptSelectionResult = ActEdt.GetSelection(OSelF)
        If OSelR.Status <> PromptStatus.OK Then Exit Sub
        Dim OIndx As Int32 = 0
        Using OpenTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim OBTR As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            ' The table list is queried with a null id, and only its first entry is used for both
            ' the field list and the data lookups. Leaving here exits the Using block without a
            ' commit, before anything has been changed.
            Dim OLstT As List(Of String) = TableList(ObjectId.Null)
            If OLstT.Count = 0 Then Exit Sub
            Dim OLstC As List(Of DataColumn) = EntityData.FieldList(OLstT(0))
            Dim OLstF As List(Of String) = DotNetSupp.GenDataTable.Names(OLstC)
            OLstF.Sort()
            Dim OIntR As PromptIntegerResult = ListSelect(ActEdt, OLstF, "Enter Choice")
            If OIntR.Status <> PromptStatus.OK Then Exit Sub
            ' ListSelect returns a 1-based choice, so choice 1 maps to OLstF(0), the
            ' alphabetically first field name after the sort.
            Dim ORFld As String = OLstF(OIntR.Value - 1)
            For Each OEntId As ObjectId In OSelR.Value.GetObjectIds
                Dim OEnt As Entity = OEntId.GetObject(OpenMode.ForWrite)
                Dim OAtDic As Dictionary(Of String, String) = GetDataDict(OEntId, OLstT(0))
                If OAtDic.ContainsKey(ORFld) = True Then
                    Dim OStrE As String = OAtDic(ORFld)
                    Dim OElvE As Double = DotNetSupp.GenStrings.ToDouble(OStrE)
                    SupExtEntity.SetElevation(OEnt, OElvE)
                    OIndx = OIndx + 1
                End If
            Next
            OpenTrans.Commit()
            If OIndx > 0 Then EchoString(ActEdt, "DS> Total of (" & OIndx & ") Objects Elevated.", True)
        End Using
    End Sub

    ''' <summary>
    ''' Explodes the selected objects, replacing each with its components in model space and copying
    ''' the source's table data onto every component.
    ''' </summary>
    Public Sub Explode()
        SetCommandHelp(ActEdt, "")
        ActEdt.WriteMessage(vbLf & "DS> Select Objects to Explode ...")
        Dim OTVLst As New List(Of TypedValue)
        OTVLst.Add(New TypedValue(DxfCode.Start, "*"))
        Dim OSelF As New SelectionFilter(OTVLst.ToArray)
        Dim OSelR As PromptSelectionResult = ActEdt.GetSelection(OSelF)
        If OSelR.Status <> PromptStatus.OK Then Exit Sub
        Using OpenTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim OBTR As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            For Each OEntId As ObjectId In OSelR.Value.GetObjectIds
                Dim OEnt As Entity = OEntId.GetObject(OpenMode.ForWrite)
                Dim OLstT As List(Of String) = TableList(OEntId)
                ' The Try wraps each entity separately, so a failure on one object moves on to the
                ' next one.
                Try
                    Dim ODBC As New DBObjectCollection
                    OEnt.Explode(ODBC)
                    If ODBC.Count > 0 Then
                        For Each ODBO As DBObject In ODBC
                            OBTR.AppendEntity(ODBO)
                            OpenTrans.AddNewlyCreatedDBObject(ODBO, True)
                            For Each OTab As String In OLstT
                                Dim ODic As Dictionary(Of String, String) = GetDataDict(OEntId, OTab)
                                ' CopyData runs once per table listed on the source, each time
                                ' copying from the source id to the new component.
                                CopyData(OEntId, ODBO.ObjectId)
                            Next
                        Next
                        ' The source is erased only when the explode produced at least one
                        ' component.
                        OEnt.Erase()
                    End If
                Catch ex As System.Exception
                End Try
            Next
            OpenTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Selects objects that have a field whose name matches a pattern and whose value contains a
    ''' given text.
    ''' </summary>
    Public Sub FindValue()
        SetCommandHelp(ActEdt, "")
        ActEdt.WriteMessage(vbLf & "DS> Select Objects to Evaluate ...")
        Dim OTVLst As New List(Of TypedValue)
        OTVLst.Add(New TypedValue(DxfCode.Start, "*"))
        Dim OSelF As New SelectionFilter(OTVLst.ToArray)
        Dim OSelR As PromptSelectionResult = ActEdt.GetSelection(OSelF)
        If OSelR.Status <> PromptStatus.OK Then Exit Sub
        Dim OStrO As New PromptStringOptions(vbCrLf & "DS> Field Name: ")
        ' With the VB Like operator the default "*" matches every field name; Like also accepts ?,
        ' # and bracketed character lists.
        OStrO.DefaultValue = "*"
        Dim OStrR As PromptResult = ActEdt.GetString(OStrO)
        If OStrR.Status <> PromptStatus.OK Then Exit Sub
        Dim OStrV As New PromptStringOptions(vbCrLf & "DS> Field Value: ")
        ' Spaces are allowed in the value. An empty reply matches every value, because
        ' Contains("") is True.
        OStrV.AllowSpaces = True
        Dim OStrS As PromptResult = ActEdt.GetString(OStrV)
        If OStrS.Status <> PromptStatus.OK Then Exit Sub
        Dim OIDLs As New List(Of ObjectId)
        Using OpenTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim OBTR As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            For Each OEntId As ObjectId In OSelR.Value.GetObjectIds
                Dim OLstT As List(Of String) = TableList(OEntId)
                For Each OTab As String In OLstT
                    Dim ODic As Dictionary(Of String, String) = GetDataDict(OEntId, OTab)
                    If ODic.Count > 0 Then
                        For Each OKeyV As KeyValuePair(Of String, String) In ODic
                            Dim OFld As String = OKeyV.Key
                            Dim OVal As String = OKeyV.Value
                            If OFld Like OStrR.StringResult Then
                                ' The match ignores case because both sides are upper-cased, so
                                ' "main st" matches the value "Main St 12".
                                If OVal.ToUpper.Contains(OStrS.StringResult.ToUpper) = True Then
                                    ' An id is added once per matching field, so an object
                                    ' matching in two fields appears twice in the list and in the
                                    ' echoed total.
                                    OIDLs.Add(OEntId)
                                End If
                            End If
                        Next
                    End If
                Next
            Next
            OpenTrans.Commit()
        End Using
        If OIDLs.Count > 0 Then
            ' The selection set is built after the transaction has been committed, from the ids
            ' collected above.
            SetSelection(ActEdt, OIDLs)
            EchoString(ActEdt, "DS> Total of (" & OIDLs.Count & ") Figures Selected", True)
        Else
            EchoString(ActEdt(), "DS> No Qualifying Figures Found !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Highlights or unhighlights each selected object depending on whether it carries any
    ''' non-empty table data.
    ''' </summary>
    Public Sub Highlight()
        SetCommandHelp(ActEdt, "")
        Dim OKeyO As New PromptKeywordOptions(vbCrLf & "DS> Highlight Objects with Entity Data:")
        OKeyO.Keywords.Add("Absent")
        OKeyO.Keywords.Add("Present")
        OKeyO.Keywords.Default = "Present"
        Dim OKeyR As PromptResult = ActEdt.GetKeywords(OKeyO)
        If OKeyR.Status <> PromptStatus.OK Then Exit Sub
        SetCommandHelp(ActEdt, "")
        ActEdt.WriteMessage(vbLf & "DS> Select Objects to Evaluate ...")
        Dim OTVLst As New List(Of TypedValue)
        OTVLst.Add(New TypedValue(DxfCode.Start, "*"))
        Dim OSelF As New SelectionFilter(OTVLst.ToArray)
        Dim OSelR As PromptSelectionResult = ActEdt.GetSelection(OSelF)
        If OSelR.Status <> PromptStatus.OK Then Exit Sub
        Dim OCoun As Int32 = 0
        Using OpenTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each OEntId As ObjectId In OSelR.Value.GetObjectIds
                ' In Absent mode an object starts as highlighted until a non-empty table is found;
                ' in Present mode it starts as not highlighted.
                Dim OOpts As Boolean = (OKeyR.StringResult = "Absent")
                Dim OLstT As List(Of String) = TableList(OEntId)
                For Each OTab As String In OLstT
                    Dim ODic As Dictionary(Of String, String) = GetDataDict(OEntId, OTab)
                    ' Only non-empty tables change the flag, which makes it False in Absent mode
                    ' and True in Present mode. An object with no tables in Present mode is
                    ' unhighlighted, and one with a three-field table in Absent mode is
                    ' unhighlighted too.
                    If ODic.Count > 0 Then
                        Select Case OKeyR.StringResult
                            Case "Absent"
                                OOpts = IIf(ODic.Count = 0, True, False)
                            Case "Present"
                                OOpts = IIf(ODic.Count > 0, True, False)
                        End Select
                    End If
                Next
                Dim OEnt As Entity = OEntId.GetObject(OpenMode.ForWrite)
                ' Highlight and Unhighlight change only how the object is displayed, not its
                ' stored data.
                If OOpts = True Then OEnt.Highlight() Else OEnt.Unhighlight()
                ' The echoed count is the number of objects left highlighted.
                OCoun = OCoun + IIf(OOpts = True, 1, 0)
            Next
            OpenTrans.Commit()
        End Using
        EchoString(ActEdt(), "DS> " & OCoun.ToString & " Qualifying Objects Found.", True)
    End Sub

End Module
