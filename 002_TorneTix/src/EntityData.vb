' Stores attribute records on AutoCAD entities as extended data (XData) under one registered
' application name, and presents them as tables, dictionaries, column lists and selections of
' entities. Every method that takes a key expects the form "XD¦NAME": it splits the key into a
' two-letter type prefix and a table name, and acts only when the prefix is "XD". Reads walk the
' entity's XData strings, each of the form "field¦value". Most writes fetch a name-to-value
' dictionary with SupExtEntity.GetExtended, change it and pass it back to SetExtended. Entities
' are reached through ObjectId.GetObject, so callers need an open transaction on the active
' drawing.
Imports System.Data.OleDb
Imports System.Math
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports DotNetSupp
Imports DotNetSupp.ExprEval
Imports DotNetSupp.GenDataTable
Imports MapWorks
Imports MapWorks.SupExtMapWorks

''' <summary>
''' Functions that assist in manipulating data records in AutoCAD drawings
''' </summary>
Public Module EntityData

    ''' <summary>
    ''' Registered application name under which every record is written. GetExtended and SetExtended
    ''' receive the same name as the literal "DSMW_XDATA", so a change here must also be made at
    ''' those calls.
    ''' </summary>
    Private XdaNam As String = "DSMW_XDATA"

    ''' <summary>
    ''' Creates and returns a data table key for a specified table name
    ''' </summary>
    Public Function DataTableKey(TblNam As String) As String

        ' ChrW(166) is the same broken-bar separator as the literal "¦" used by the other methods,
        ' so keys built here split correctly at index 2.
        Dim TblKey = ""

        ' The name is upper-cased, so "parcels" gives "XD¦PARCELS". The other methods then take
        ' Substring(0, 2) = "XD" and Substring(3) = "PARCELS".
        TblKey = "XD" & ChrW(166) & TblNam.ToUpper

        Return TblKey

    End Function

    ''' <summary>
    ''' Gets the data table for the specified drawing entities
    ''' </summary>
    Public Function GetDataTable(DatKey As String, OidLst As List(Of ObjectId), Optional ExiOnl As Boolean = False _
                                     ) As DataTable

        Dim DatTbl As New DataTable()
        Dim DsnTbl As DataTable

        ' A key shorter than two characters throws here. A two-character key passes and yields an
        ' empty table name from Substring(3).
        Dim TypKey = DatKey.Substring(0, 2)
        Dim TblNam = DatKey.Substring(3)

        Dim ActDwg = SupExtDatabase.ActDbs

        Select Case TypKey

            Case "XD"

                Dim AppDic As DBDictionary
                Dim RegApp As RegAppTable

                ' If the application was never registered, no entity can hold its XData, so the
                ' table gets only its Handle column.
                RegApp = ActDwg.RegAppTableId.GetObject(OpenMode.ForRead)

                If RegApp.Has(XdaNam) Then

                    ' Working table that collects raw string columns. FieldAnalyze then derives
                    ' the returned table from it.
                    DsnTbl = New DataTable()
                    DsnTbl.Columns.Add("Handle", GetType(String))

                    ' Each entity is read in two passes. The first adds any new field columns and
                    ' the second fills a row, so every row's fields already exist as columns when
                    ' it is written.
                    For Each EntOid As ObjectId In OidLst

                        Dim Ent As Entity = EntOid.GetObject(OpenMode.ForRead)
                        Dim XDat As Object =
                                Ent.GetXDataForApplication(XdaNam)

                        ' Entities without this application's XData are skipped and add no row.
                        If Not XDat Is Nothing Then

                            Dim ValTyps As Array =
                                    Ent.GetXDataForApplication(XdaNam).AsArray

                            If ValTyps.Length > 0 Then

                                For Each ValTyp As TypedValue In ValTyps

                                    ' Type code 1000 is DxfCode.ExtendedDataAsciiString. Other
                                    ' XData items, such as the application name (1001), are
                                    ' ignored.
                                    If ValTyp.TypeCode = 1000 Then

                                        Dim FldSpc As String = ValTyp.Value
                                        Dim DelIdx = FldSpc.IndexOf("¦")

                                        ' The separator must sit after at least one character.
                                        ' "ZONE¦R2" gives column ZONE, while "¦R2" (index 0) and
                                        ' strings with no separator (index -1) are skipped.
                                        If DelIdx > 0 Then

                                            Dim FldNam =
                                                FldSpc.Substring(0, DelIdx).ToUpper

                                            If Not DsnTbl.Columns.Contains(FldNam) Then

                                                DsnTbl.Columns.Add(FldNam, GetType(String))

                                            End If

                                        End If

                                    End If

                                Next

                                Dim EntRow = DsnTbl.Rows.Add()

                                ' The handle is stored as upper-case hex with no prefix, so handle
                                ' 675 becomes "2A3". SetDataTable later matches rows by this same
                                ' text.
                                EntRow("Handle") = EntOid.Handle.Value.ToString("X")

                                For Each ValTyp As TypedValue In ValTyps

                                    If ValTyp.TypeCode = 1000 Then

                                        Dim FldSpc As String = ValTyp.Value
                                        Dim DelIdx = FldSpc.IndexOf("¦")

                                        If DelIdx > 0 Then

                                            ' The name is not upper-cased here, unlike the column
                                            ' added above. DataTable column lookup ignores case
                                            ' when only one column matches, so "Zone" still finds
                                            ' column ZONE.
                                            Dim FldNam = FldSpc.Substring(0, DelIdx)
                                            Dim FldVal = FldSpc.Substring(DelIdx + 1)

                                            EntRow(FldNam) = FldVal

                                        End If

                                    End If

                                Next

                            End If

                        End If

                    Next

                    DatTbl = FieldAnalyze(DsnTbl)

                    ' The table name keeps the caller's casing of the name, not the upper-cased
                    ' form.
                    DatTbl.TableName = "XD" & ChrW(166) & TblNam

                    DsnTbl.Clear()
                    DsnTbl = Nothing

                Else

                    ' No entity can carry a record yet: the table has only its Handle column.
                    DatTbl.Columns.Add("Handle", GetType(String))
                    DatTbl.TableName = "XD" & ChrW(166) & TblNam

                End If

        End Select

        ' For any prefix other than "XD", the result is an empty, unnamed table.
        Return DatTbl

    End Function

    ''' <summary>
    ''' Sets the entire data table
    ''' </summary>
    Public Function SetDataTable(DatKey As String, DatTbl As DataTable) As Boolean

        ' Stays False when the table has no Handle column or the prefix is not "XD". In those
        ' cases no entity is changed.
        Dim SetSuc As Boolean = False

        If DatTbl.Columns.Contains("Handle") Then

            Dim TypKey As String = DatKey.Substring(0, 2)
            Dim TblNam As String = DatKey.Substring(3)

            Dim ObjLst As New List(Of ObjectId)

            ' Every Handle cell is turned into an ObjectId first, and the write loop then finds
            ' each entity's row again by its handle text.
            For Each EntRow As DataRow In DatTbl.Rows

                Dim HanStr As String = EntRow("Handle")
                Dim ObjOid = SupExtObjectId.ObjMix2Oid(HanStr)

                ObjLst.Add(ObjOid)

            Next

            Select Case TypKey


                Case "XD"

                    For Each ObjOid As ObjectId In ObjLst

                        Dim HanStr As String =
                                ObjOid.Handle.Value.ToString("X")

                        Dim Ent As Entity = ObjOid.GetObject(OpenMode.ForWrite)

                        Dim ExtDic = SupExtEntity.GetExtended(Ent, "DSMW_XDATA")

                        ' The lookup text is rebuilt from the ObjectId's handle in the hex form
                        ' that GetDataTable writes.
                        Dim EntRows() = DatTbl.Select("Handle = '" & HanStr & "'")

                        ' Only a single matching row updates the entity. With zero or several
                        ' matches, the dictionary is written back unchanged by the call after this
                        ' block.
                        If EntRows.Length() = 1 Then

                            For Each CalCol As DataColumn In DatTbl.Columns

                                If Not CalCol.ColumnName.Equals("Handle") Then

                                    Dim ColNam As String = CalCol.ColumnName

                                    Dim ColVal = ""

                                    ' DBNull cells are stored as an empty string. This keeps the
                                    ' key present with no value, rather than removing it.
                                    If Not IsDBNull(EntRows(0)(ColNam)) Then

                                        ColVal = EntRows(0)(ColNam)

                                    End If

                                    ' Columns in the table overwrite or add keys. Keys on the
                                    ' entity that have no column in the table are kept.
                                    If Not ExtDic.ContainsKey(ColNam) Then

                                        ExtDic.Add(ColNam, ColVal)

                                    Else

                                        ExtDic(ColNam) = ColVal

                                    End If

                                End If

                            Next

                        End If

                        SupExtEntity.SetExtended(Ent, ExtDic, "DSMW_XDATA")

                    Next

                    ' Reported as success once every listed entity has been written back, even if
                    ' some rows found no match.
                    SetSuc = True

                Case Else

            End Select

        End If

        Return SetSuc

    End Function

    ''' <summary>
    ''' Copies every table the source carries onto the target. Each copy merges the source's fields
    ''' into the target's existing dictionary, so target-only fields survive and shared fields take
    ''' the source's value.
    ''' </summary>
    Public Function CopyData(SrcOid As ObjectId, TarOid As ObjectId) As Boolean

        Dim CopySuc As Boolean = False

        Dim SrcTbls As List(Of String) = EntityData.TableList(SrcOid)

        For Each SrcTbl As String In SrcTbls

            EntityData.TableCheck(SrcTbl, New List(Of ObjectId)({SrcOid, TarOid}))

            Dim SrcDic As Dictionary(Of String, String) = EntityData.GetDataDict(SrcOid, SrcTbl)

            EntityData.SetDataDict(TarOid, SrcTbl, SrcDic)

        Next

        ' Always True once the loop ends. A failure shows only as an exception from the calls
        ' inside the loop.
        CopySuc = True

        Return CopySuc

    End Function

    ''' <summary>
    ''' Adds a new field to the data dictionary
    ''' </summary>
    Public Sub FieldAdd(DatKey As String, ColNam As String, ColTyp As String, _
                        ColDes As String, Optional OidLst As List(Of ObjectId) = Nothing _
                        )


        Dim TypKey As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)

        Select Case TypKey

            Case "XD"

                ' Without an entity list nothing is changed, because fields exist only on the
                ' entities that carry them.
                If Not OidLst Is Nothing Then

                    For Each EntOid As ObjectId In OidLst

                        Dim Ent As Entity = EntOid.GetObject(OpenMode.ForWrite)
                        Dim ExtDic = SupExtEntity.GetExtended(Ent, "DSMW_XDATA")

                        ' The field is added with an empty value, and only to entities that lack
                        ' it. Existing values are never reset, and entities that already have the
                        ' field are not written.
                        If Not ExtDic.ContainsKey(ColNam) Then

                            ExtDic.Add(ColNam, "")

                            Call SupExtEntity.SetExtended(Ent, ExtDic, "DSMW_XDATA")

                        End If

                    Next

                End If

        End Select

    End Sub

    ''' <summary>
    ''' Deletes a field from the data dictionary
    ''' </summary>
    Public Sub FieldDelete(DatKey As String, ColNam As String, Optional OidLst As List(Of ObjectId) = Nothing)

        Dim TypKey As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)

        Select Case TypKey

            Case "XD"

                If Not OidLst Is Nothing Then

                    For Each EntOid As ObjectId In OidLst

                        Dim Ent As Entity = EntOid.GetObject(OpenMode.ForWrite)
                        Dim ExtDic = SupExtEntity.GetExtended(Ent, "DSMW_XDATA")

                        ' Entities lacking the field are not written. Removing the key drops both
                        ' the field and its value from that entity only.
                        If ExtDic.ContainsKey(ColNam) Then

                            ExtDic.Remove(ColNam)

                            SupExtEntity.SetExtended(Ent, ExtDic, "DSMW_XDATA")

                        End If

                    Next

                End If

        End Select

    End Sub

    ''' <summary>
    ''' Creates and returns a list of data columns
    ''' </summary>
    Public Function FieldList(DatKey As String) As List(Of DataColumn)
        Dim FlsLst As New List(Of DataColumn)

        Dim TypKey As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)

        Select Case TypKey

            Case "XD"

                Dim AppLst As New List(Of String)
                Dim SelFil As SelectionFilter

                Dim TypVal As New List(Of TypedValue)
                ' The filter value ExtendedDataRegAppName (1001) selects entities that carry XData
                ' registered under the given table name.
                TypVal.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, TblNam))
                SelFil = New SelectionFilter(TypVal.ToArray)

                Dim PtOut = SupExtEditor.ActEdt.SelectAll(New SelectionFilter(TypVal.ToArray))

                ' SelectAll yields a null Value when nothing matches, which leaves the list empty.
                If PtOut.Value IsNot Nothing Then

                    For Each EntOid As ObjectId In PtOut.Value.GetObjectIds

                        Dim Ent As Entity = EntOid.GetObject(OpenMode.ForRead)
                        Dim AppDat As Array =
                                Ent.GetXDataForApplication(TblNam).AsArray

                        If AppDat.Length > 0 Then

                            For Each ValTyp As TypedValue In AppDat

                                If ValTyp.TypeCode = 1000 Then

                                    Dim FldSpc As String = ValTyp.Value
                                    Dim DelIdx = FldSpc.IndexOf("¦")

                                    If DelIdx > 0 Then

                                        Dim FldNam = FldSpc.Substring(0, DelIdx)

                                        ' Fields are deduplicated case-sensitively and listed in
                                        ' first-seen order, so "Zone" and "ZONE" become two
                                        ' columns.
                                        If Not AppLst.Contains(FldNam) Then

                                            FlsLst.Add(New DataColumn(FldNam, GetType(String)))

                                            AppLst.Add(FldNam)

                                        End If

                                    End If

                                End If

                            Next

                        End If

                    Next

                End If

            Case Else

        End Select

        Return FlsLst

    End Function

    ''' <summary>
    ''' Renames an existing field in the data dictionary
    ''' </summary>
    Public Sub FieldRename(DatKey As String, OldNam As String, NewNam As String, Optional OidLst As List(Of ObjectId) = Nothing)

        Dim TypKey As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)

        Select Case TypKey

            Case "XD"

                If Not OidLst Is Nothing Then

                    For Each EntOid As ObjectId In OidLst

                        Dim Ent As Entity = EntOid.GetObject(OpenMode.ForWrite)
                        Dim ExtDic = SupExtEntity.GetExtended(Ent, "DSMW_XDATA")

                        ' Only entities that have the old field are renamed and written back.
                        ' Others are left as they are.
                        If ExtDic.ContainsKey(OldNam) Then

                            Call SupExtDictionary.Rename(ExtDic, OldNam, NewNam)

                            SupExtEntity.SetExtended(Ent, ExtDic, "DSMW_XDATA")

                        End If

                    Next

                End If

        End Select

    End Sub

    ''' <summary>
    ''' Creates and returns a dictionary of data fields and values for an entity
    ''' </summary>
    Public Function GetDataDict(EntOid As ObjectId, DatKey As String) As Dictionary(Of String, String)

        ' This case-insensitive dictionary is returned only for a non-"XD" prefix, as an empty
        ' result. The "XD" case replaces it with whatever GetExtended returns.
        Dim DatDic As Dictionary(Of String, String) =
                New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Dim Ent As Entity = EntOid.GetObject(OpenMode.ForRead)
        Dim TypKey As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)

        Select Case TypKey

            Case "XD"

                DatDic = SupExtEntity.GetExtended(Ent, "DSMW_XDATA")

        End Select

        Return DatDic

    End Function

    ''' <summary>
    ''' Creates and returns a data set
    ''' </summary>
    Public Function GetDataSet(Optional OidLst As List(Of ObjectId) = Nothing) As DataSet

        ' The data set is named after the active drawing's file name with ".dwg" removed, so
        ' "Site.dwg" gives "Site". The match is case-sensitive, so ".DWG" stays in the name.
        Dim DatSet As New DataSet(SupExtEditor.DwgName(SupExtEditor.ActEdt).Replace(".dwg", ""))
        Dim DatTbl As DataTable = Nothing

        If OidLst Is Nothing Then OidLst = New List(Of ObjectId)

        Return DatSet

    End Function

    ''' <summary>
    ''' Creates and returns a dictionary of data table descriptions
    ''' </summary>
    Public Function GetDescriptions() As Dictionary(Of String, String)

        Dim DatDic As New Dictionary(Of String, String)

        Dim ActDwg = SupExtDatabase.ActDbs

        Dim AppDic As DBDictionary
        Dim RegApp As RegAppTable

        RegApp = ActDwg.RegAppTableId.GetObject(OpenMode.ForRead)

        ' Yields at most one entry, with the key "XD¦DSMW_XDATA" and an empty description, and
        ' only when the application is registered.
        If RegApp.Has(XdaNam) Then

            DatDic.Add("XD¦" & XdaNam.ToUpper, "")

        End If

        Return DatDic

    End Function

    ''' <summary>
    ''' Creates and returns a list of object ids for a given table type
    ''' </summary>
    Public Function GetObjectIds(DatKey As String) As List(Of ObjectId)
        Dim OidLst As New List(Of ObjectId)

        Dim TypKey = DatKey.Substring(0, 2)
        Dim TblNam = DatKey.Substring(3)

        Select Case TypKey

            Case "XD"

                Dim SelFil As SelectionFilter

                Dim TypVal As New List(Of TypedValue)
                TypVal.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, TblNam))

                SelFil = New SelectionFilter(TypVal.ToArray)

                ' Selects every entity carrying XData under the table name. If nothing matches, an
                ' empty list is returned.
                Dim PtOut = SupExtEditor.ActEdt.SelectAll(New SelectionFilter(TypVal.ToArray))

                If PtOut.Value IsNot Nothing Then

                    OidLst.AddRange(PtOut.Value.GetObjectIds)

                End If

        End Select

        Return OidLst

    End Function

    ''' <summary>
    ''' Initializes a data table using the data dictionary
    ''' </summary>
    Public Function Initialize(EntOid As ObjectId, DatKey As String) As Boolean

        Dim IniSuc As Boolean = False

        Dim Ent = EntOid.GetObject(OpenMode.ForWrite)

        Dim TypKey As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)

        Select Case TypKey

            Case "XD"

                Dim AppNam As String = XdaNam
                Dim RegDat As Object = Ent.GetXDataForApplication(AppNam)

                ' Entities that already carry XData for this application are left unchanged, and
                ' the result stays False.
                If RegDat Is Nothing Then

                    ' The application is registered before writing, because AutoCAD rejects XData
                    ' for an unregistered application name.
                    Call SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, AppNam)

                    ' Field names are taken from entities across the drawing via FieldList, so a
                    ' new record starts with the same fields as existing ones.
                    Dim FldNams As List(Of String) = Names(FieldList(DatKey))
                    Dim FldNam As String
                    Dim FldSpc As String
                    Dim XdaBuf As New ResultBuffer()

                    Try

                        XdaBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam))

                        For Each FldNam In FldNams

                            ' Each field is written as "name¦" with an empty value. The readers
                            ' above split this into the name and "".
                            FldSpc = FldNam & ChrW(166)

                            XdaBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, FldSpc))

                        Next

                        Ent.UpgradeOpen()
                        ' Assigning the buffer sets this application's XData on the entity. The
                        ' Finally block disposes of the buffer whether or not the assignment
                        ' succeeds.
                        Ent.XData = XdaBuf

                        IniSuc = True

                    Finally

                        If XdaBuf IsNot Nothing Then XdaBuf.Dispose()

                    End Try

                End If

            Case Else

        End Select

        Return IniSuc

    End Function

    ''' <summary>
    ''' Creates a data initialization string for a given index
    ''' </summary>
    Public Function SetDataInit(TblNam As String, Optional ObjLst As List(Of String) = Nothing) As String

        Dim DatKey = ""

        ' Unlike DataTableKey, the name is not upper-cased, so "parcels" gives "XD¦parcels". The
        ' list argument is not used.
        DatKey = "XD" & ChrW(166) & TblNam

        Return DatKey

    End Function

    ''' <summary>
    ''' Sets a data dictionary for a given string index
    ''' </summary>
    Public Function SetDataDict(EntOid As ObjectId, DatKey As String, DatDic As Dictionary(Of String, String) _
                                    ) As Boolean

        Dim SetSuc As Boolean = False

        Dim TypKey As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)

        Dim Ent As Entity = EntOid.GetObject(OpenMode.ForWrite)

        Select Case TypKey

            Case "XD"

                Dim ExtDic As Dictionary(Of String, String) = SupExtEntity.GetExtended(Ent, "DSMW_XDATA")

                ' Merge rule: incoming keys are added or overwritten, and keys only on the entity
                ' are kept.
                For Each KvpVal In DatDic

                    If Not ExtDic.ContainsKey(KvpVal.Key) Then

                        ExtDic.Add(KvpVal.Key, KvpVal.Value)

                    Else

                        ExtDic(KvpVal.Key) = DatDic(KvpVal.Key)

                    End If

                Next

                SupExtEntity.SetExtended(Ent, ExtDic, "DSMW_XDATA")

                SetSuc = True

            ' For a non-"XD" prefix the result is False. The entity has still been opened for
            ' write above.
            Case Else


        End Select


        Return SetSuc

    End Function

    Public Sub TableCheck(DatKey As String, OidLst As List(Of ObjectId))

    End Sub

    Public Function TableList(Optional EntOid As ObjectId = Nothing) As List(Of String)
        Dim TblLst As New List(Of String)

        Dim ActDwg = SupExtDatabase.ActDbs

        Dim AppDic As DBDictionary
        Dim RegApp As RegAppTable

        RegApp = ActDwg.RegAppTableId.GetObject(OpenMode.ForRead)

        If RegApp.Has(XdaNam) Then

            ' A default argument is ObjectId.Null, whose IsValid is False. That case means a
            ' drawing-wide check instead of a check on one entity.
            If Not EntOid.IsValid Then

                Dim TypLst As New List(Of TypedValue)
                TypLst.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, XdaNam))
                Dim SelFil As New SelectionFilter(TypLst.ToArray)

                Dim PtOut = SupExtEditor.ActEdt.SelectAll(New SelectionFilter(TypLst.ToArray))

                ' In the drawing-wide case the key is listed only if at least one entity still
                ' carries the XData, not merely because the application is registered.
                If PtOut.Value IsNot Nothing Then

                    TblLst.Add("XD¦" & XdaNam.ToUpper)

                End If

            Else

                Dim Ent As Entity = EntOid.GetObject(OpenMode.ForRead)

                Dim RegDat As Object = _
                        Ent.GetXDataForApplication(XdaNam)

                If RegDat IsNot Nothing Then

                    TblLst.Add("XD¦" & XdaNam.ToUpper)

                End If
            End If
        End If

        Return TblLst

    End Function

    Public Function TableRemove(DatKey As String, EntOid As ObjectId) As Boolean

        Dim RemSuc As Boolean = False

        Dim TypKey As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)

        Select Case TypKey

            Case "XD"

                If EntOid.IsValid Then

                    Dim EntBas As Entity = EntOid.GetObject(OpenMode.ForWrite)

                    ' A buffer holding only the application name clears that application's XData
                    ' from the entity. XData of other applications is kept.
                    EntBas.XData = New ResultBuffer(New TypedValue((DxfCode.ExtendedDataRegAppName), XdaNam))

                    RemSuc = True

                Else

                    Dim RegApp As RegAppTable = SupExtDatabase.ActDbs.RegAppTableId.GetObject(OpenMode.ForRead)

                    If RegApp.Has(XdaNam) Then

                        Dim TypLst As New List(Of TypedValue)
                        TypLst.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, XdaNam))

                        Dim SelFil As New SelectionFilter(TypLst.ToArray)

                        Dim PtOut = SupExtEditor.ActEdt.SelectAll(New SelectionFilter(TypLst.ToArray))

                        If PtOut.Value IsNot Nothing Then

                            ' One buffer holding only the application name is assigned to each
                            ' selected entity. This strips the records from the whole drawing
                            ' before the registration is purged.
                            Dim XdaBuf As New ResultBuffer()

                            XdaBuf.Add(New TypedValue((DxfCode.ExtendedDataRegAppName), XdaNam))

                            Dim EntOids() = PtOut.Value.GetObjectIds

                            For Each SelOid As ObjectId In EntOids

                                Dim EntBas As Entity = SelOid.GetObject(OpenMode.ForWrite)
                                EntBas.XData = XdaBuf

                            Next

                            XdaBuf.Dispose()

                        End If
                        Dim ObjOids As New ObjectIdCollection
                        ' The registration is purged only after every entity has lost its XData,
                        ' because Purge keeps referenced records out of the erasable set.
                        Dim RecOid As RegAppTableRecord = RegApp.Item(XdaNam).GetObject(OpenMode.ForWrite)
                        ObjOids.Add(RecOid.ObjectId)
                        ' Purge removes from the collection any id that is still in use. Only ids
                        ' left afterwards are erased, so a referenced registration survives.
                        SupExtDatabase.ActDbs.Purge(ObjOids)
                        If ObjOids.Count > 0 Then
                            For Each ObjOid As ObjectId In ObjOids
                                Dim DbObj = ObjOid.GetObject(OpenMode.ForWrite)
                                DbObj.Erase()
                            Next
                        End If
                        ' Success is reported after the purge attempt, even when the registration
                        ' could not be erased.
                        RemSuc = True

                    End If

                End If

        End Select

        Return RemSuc

    End Function

    Public Function TableRename(OldKey As String, NewKey As String) As Boolean

        Dim RenSuc As Boolean = False

        Dim OldTyp As String = OldKey.Substring(0, 2)
        Dim OldNam As String = OldKey.Substring(3)
        Dim NewTyp As String = NewKey.Substring(0, 2)
        Dim NewNam As String = NewKey.Substring(3)

        ' Keys with different type prefixes are never processed. The result is False in every
        ' case.
        If OldTyp.Equals(NewTyp) Then

            Select Case OldTyp

                Case "XD"

                    RenSuc = False

            End Select

        End If

        Return RenSuc

    End Function


End Module
