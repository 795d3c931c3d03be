' Imports the shapefiles checked in the form's grid into the active drawing, building one kind of
' entity per file and attaching each record's attribute fields to the entities it produces. For
' each checked row the handler first declares the selected fields on an entity-data table. It then
' opens the shapefile, walks its records and builds points or linework according to the file's
' shape code and the row's target type. Finally it sets colour, layer, field data and hyperlinks
' on every new entity. A single transaction spans all rows, so entities, layers and groups become
' permanent only at the final commit, and ids are collected per file so each file can become one
' named group.
Imports DotNetSupp
Imports acp = Autodesk.AutoCAD.ApplicationServices
Imports acb = Autodesk.AutoCAD.DatabaseServices
Imports acg = Autodesk.AutoCAD.Geometry

Partial Public Class MapShapeMan
    Inherits System.Windows.Forms.Form

    Private Sub ImpPrc_Click(sender As System.Object, e As System.EventArgs) Handles ImpPrc.Click

        ' ErrStr decides at the end whether the form closes or stays open with a message, and
        ' DteBeg times the whole run for the closing echo.
        Dim ErrStr As String = ""
        Dim DteBeg As DateTime = Now()

        '\\ Point Numbers Used
        Dim NumLst As New List(Of Integer)

        '\\ Group Dictionary
        Dim GrpDic As New Dictionary(Of String, List(Of acb.ObjectId))

        ' Maps shapefile field names to drawing field names; it renames both the declared data
        ' fields and the keys of every record's data, so the two stay matched.
        Dim TraDic As Dictionary(Of String, String) = TranslateDict()
        ' The layer current at the moment of the click is the fallback for every entity whose row
        ' has no Layer property.
        Dim MShLay As String = CStr(acp.Application.GetSystemVariable("CLAYER"))

        Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Processing Folder ... ", False)
        Call GenSystem.DoEvents()

        Using tr As acb.Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction

            ' Model space is opened for write once and reused for every entity appended across all
            ' rows.
            Dim ms As acb.BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), acb.OpenMode.ForWrite)

            ' Unchecked rows are skipped entirely; the row index is also used below to scroll the
            ' grid to the file being read.
            For i As Integer = 0 To ImpGrd.RowCount - 1

                '\\ Is the Row Checked
                If ImpGrd(ChkCol.Index, i).Value = True Then

                    '\\ Row Information
                    Dim ImpPth As String = CStr(ImpGrd.Rows(i).Tag)
                    ' The row Tag holds the shapefile path, while the file column names the ImpDat
                    ' table, the entity-data table and the group key.
                    Dim ImpTbl As String = CStr(ImpGrd(FilCol.Index, i).Value)
                    Dim ImpEnt As String = CStr(ImpGrd(DrwCol.Index, i).Value)
                    Dim PrpStr As String = CStr(ImpGrd(PrpCol.Index, i).Value)
                    ' Keys of this map (Number, Description, Name, Layer, Elevation, Width) select
                    ' per-entity values, and Number and Layer values are written as [FieldName]
                    ' references that are filled from each record.
                    Dim PrpDic As Dictionary(Of String, String) = ImportPropToDict(PrpStr)
                    ' The entity-data table is set up before any field is added, with codes picked
                    ' from the target entity type; the returned name is where every record's data
                    ' is written.
                    Dim DatTbl As String = EntityData.SetDataInit(ImpTbl, PropCodes(ImpEnt))
                    Dim ExcDat As DataTable = ImpDat.Tables(ImpTbl)

                    '\\ Add Fields To Data Table
                    For Each DatRow As DataRow In ExcDat.Rows
                        ' Only field rows flagged in column 0 are declared; column 1 holds the
                        ' field name and column 2 a one-letter type code.
                        If DatRow(0) = True Then
                            Dim FldNam As String = CStr(DatRow(1))
                            If TraDic.ContainsKey(FldNam) Then FldNam = TraDic(FldNam)

                            '\\ Add The Text
                            Dim FldTyp As String = ""
                            ' A type code other than F, N or C leaves FldTyp empty when the field
                            ' is added.
                            Dim FldDef As String
                            '\\ Translate Types;  F = Float or Double; N = Integer; C = String
                            Select Case DatRow(2)
                                Case "F"
                                    FldTyp = "Double"
                                Case "N"
                                    FldTyp = "Integer"
                                Case "C"
                                    FldTyp = "String"
                            End Select
                            FldDef = "Added " & Now.ToString
                            Call EntityData.FieldAdd(DatTbl, FldNam, FldTyp, FldDef, Nothing)
                        End If
                    Next

                    '\\ Processing Data Row
                    Dim ImpIds As New List(Of acb.ObjectId)

                    ' The Using block closes the shapefile once its records are read, even when
                    ' building an entity throws.
                    Using Shp As New ShapeFile
                        Shp.EchoCmds = False
                        Shp.Open(ImpPth)

                        ' Records are indexed from 0 to Count - 1, so an empty file creates
                        ' nothing but still adds an empty group entry below.
                        Dim ItmCnt As Integer = CInt(Shp.Count)
                        For ItmInt As Integer = 0 To ItmCnt - 1

                            '\\ Entity Ids
                            Dim ImpTmp As New List(Of acb.ObjectId)

                            ' Each record re-selects this row and pumps messages so the grid shows
                            ' which file is in progress.
                            ImpGrd.FirstDisplayedScrollingRowIndex = i
                            ImpGrd.CurrentCell = ImpGrd.Rows(i).Cells(0)
                            Call GenSystem.DoEvents()

                            '\\ Field Data
                            Dim FldDic As Dictionary(Of String, String) = Shp.ReadData(ItmInt)

                            ' Codes follow the shapefile standard: 1, 11 and 21 are point, PointZ
                            ' and PointM records; 3, 13 and 23 are polylines and 5, 15 and 25
                            ' polygons, all read as lists of parts. Any other code produces no
                            ' entity for the record.
                            Select Case Shp.FileCode
                                Case 1, 11, 21
                                    Dim PntVal As acg.Point3d = Shp.ReadPoint(ItmInt)
                                    Select Case ImpEnt
                                        ' "<Auto>" leaves numbering to Points.Add unless the
                                        ' Number property names a record field whose integer is
                                        ' not yet used. For example, with two records valued 12,
                                        ' the first becomes point 12 and the second stays <Auto>.
                                        ' NumLst spans every row, so the check covers all files in
                                        ' this run.
                                        Case "CogoPoint"
                                            Dim SrvPnt As New SurveyPoint
                                            SrvPnt.Point = "<Auto>"
                                            SrvPnt.Location = Shp.ReadPoint(ItmInt)
                                            If PrpDic.ContainsKey("Number") Then
                                                Dim FldTmp As String = PrpDic("Number").Replace("[", "").Replace("]", "")
                                                If FldDic.ContainsKey(FldTmp) Then
                                                    Dim NumVal As String = FieldParse(FldTmp, FldDic)
                                                    Dim NumInt As Integer = CInt(FldDic(FldTmp))
                                                    If NumLst.Contains(NumInt) = False Then
                                                        SrvPnt.Point = CStr(NumInt)
                                                        NumLst.Add(NumInt)
                                                    End If
                                                End If
                                            End If
                                            If PrpDic.ContainsKey("Description") Then SrvPnt.RawDescription = FieldParse(PrpDic("Description"), FldDic)
                                            ImpTmp.AddRange(Points.Add(New List(Of SurveyPoint)(New SurveyPoint() {SrvPnt}), False, ImpTbl))
                                        ' A plain DBPoint must be appended and registered in the
                                        ' transaction before its id can be opened in the layer
                                        ' step.
                                        Case "Point"
                                            Dim DbPnt As New acb.DBPoint
                                            DbPnt.SetDatabaseDefaults()
                                            DbPnt.Position = PntVal
                                            ms.AppendEntity(DbPnt)
                                            tr.AddNewlyCreatedDBObject(DbPnt, True)
                                            ImpTmp.Add(DbPnt.ObjectId)
                                    End Select

                                Case 3, 5, 13, 15, 23, 25
                                    ' Each part of a multi-part record becomes its own entity, and
                                    ' all of them share the record's field data.
                                    Dim PtlCol As List(Of List(Of acg.Point3d)) = Shp.ReadPoints(ItmInt)
                                    For Each PtlLst As List(Of acg.Point3d) In PtlCol

                                        ' A part whose last point repeats its first counts as
                                        ' closed: for A,B,C,A the duplicate is dropped, leaving
                                        ' A,B,C with CloFlg True, so closed entities carry no
                                        ' zero-length final segment.
                                        Dim CloFlg As Boolean = False
                                        Dim CenPnt As acg.Point3d = PtlLst.Item(PtlLst.Count - 1)
                                        If CenPnt.Equals(PtlLst.Item(0)) Then
                                            PtlLst.RemoveAt(PtlLst.Count - 1)
                                            CloFlg = True
                                        End If

                                        Select Case ImpEnt
                                            ' The multiline takes the drawing's current multiline
                                            ' style and the CMLSCALE value, with its normal set to
                                            ' the Z axis.
                                            Case "MultiLine"
                                                Dim Mline As New acb.Mline
                                                Mline.SetDatabaseDefaults(SupExtDatabase.ActDbs())
                                                Mline.Style = SupExtDatabase.ActDbs().CmlstyleID
                                                Mline.Scale = CDbl(acp.Application.GetSystemVariable("CMLSCALE"))
                                                Mline.Normal = acg.Vector3d.ZAxis
                                                For CrtInt As Integer = 0 To PtlLst.Count - 1
                                                    Mline.AppendSegment(PtlLst(CrtInt))
                                                Next
                                                Mline.IsClosed = CloFlg
                                                ms.AppendEntity(Mline)
                                                tr.AddNewlyCreatedDBObject(Mline, True)
                                                ImpTmp.Add(Mline.ObjectId)
                                            ' Parcels are always closed polylines, whatever CloFlg
                                            ' says. The name defaults to a date-time key unless a
                                            ' Name property is set, and the id returned by
                                            ' AddPolyline, not the polyline's own, is the one that
                                            ' receives layer and data.
                                            Case "Parcel"
                                                Dim Loop1 As New acb.Polyline
                                                Loop1.SetDatabaseDefaults()
                                                For CrtInt As Integer = 0 To PtlLst.Count - 1
                                                    Loop1.AddVertexAt(CrtInt, SupExtPoint3d.To2D(PtlLst(CrtInt)), 0, 0, 0)
                                                Next
                                                Loop1.Closed = True
                                                ms.AppendEntity(Loop1)
                                                tr.AddNewlyCreatedDBObject(Loop1, True)
                                                '\\ Add To Parcel Manager
                                                Dim ParNam As String = GenDateTime.DateTimeKey(Nothing)
                                                Dim ParDsc As String = ""
                                                If PrpDic.ContainsKey("Name") Then ParNam = FieldParse(PrpDic("Name"), FldDic)
                                                If PrpDic.ContainsKey("Description") Then ParDsc = FieldParse(PrpDic("Description"), FldDic)
                                                Dim ParIdn As acb.ObjectId = Parcels.AddPolyline(ParNam, Loop1.ObjectId, ParDsc)
                                                ImpTmp.Add(ParIdn)
                                            ' Each point is flattened with To2D; when present, the
                                            ' Elevation and Width properties are read from the
                                            ' record and converted to numbers.
                                            Case "Polyline2d"
                                                Dim CrtInt As Integer = 0
                                                Dim Pol2d As New acb.Polyline
                                                Pol2d.SetDatabaseDefaults()
                                                For Each CrtPnt As acg.Point3d In PtlLst
                                                    Pol2d.AddVertexAt(CrtInt, SupExtPoint3d.To2D(CrtPnt), 0, 0, 0)
                                                    CrtInt += 1
                                                Next
                                                If PrpDic.ContainsKey("Elevation") Then Pol2d.Elevation = GenStrings.ToDouble(FieldParse(PrpDic("Elevation"), FldDic))
                                                If PrpDic.ContainsKey("Width") Then Pol2d.ConstantWidth = GenStrings.ToDouble(FieldParse(PrpDic("Width"), FldDic))
                                                Pol2d.Closed = CloFlg
                                                ms.AppendEntity(Pol2d)
                                                tr.AddNewlyCreatedDBObject(Pol2d, True)
                                                ImpTmp.Add(Pol2d.ObjectId)
                                            ' The 3D polyline keeps the Z values of the points and
                                            ' takes CloFlg as its closed state.
                                            Case "Polyline3d"
                                                Dim Pol3d As New acb.Polyline3d(acb.Poly3dType.SimplePoly, _
                                                                                SupExtPntCollection.ToCollection(PtlLst), _
                                                                                CloFlg)
                                                Pol3d.SetDatabaseDefaults()
                                                ms.AppendEntity(Pol3d)
                                                tr.AddNewlyCreatedDBObject(Pol3d, True)
                                                ImpTmp.Add(Pol3d.ObjectId)
                                            Case "Spline"
                                                ' The spline is fitted through the points with the
                                                ' vector (0.5, 0.5, 0) as both start and end
                                                ' tangent, order 4 and fit tolerance 0, so the curve
                                                ' passes through every point.
                                                Dim Normal As New acg.Point3d(0.5, 0.5, 0)
                                                Dim nrmVec As acg.Vector3d = Normal.GetAsVector
                                                Dim NewSpl As New acb.Spline(SupExtPntCollection.ToCollection(PtlLst), _
                                                                             nrmVec, nrmVec, 4, 0)
                                                NewSpl.SetDatabaseDefaults()
                                                ms.AppendEntity(NewSpl)
                                                tr.AddNewlyCreatedDBObject(NewSpl, True)
                                                ImpTmp.Add(NewSpl.ObjectId)
                                        End Select

                                    Next

                            End Select

                            '\\ Color And Layer
                            If ImpTmp.Count > 0 Then
                                For Each EntIdn As acb.ObjectId In ImpTmp
                                    Dim CrtEnt As acb.Entity = CType(EntIdn.GetObject(acb.OpenMode.ForWrite), acb.Entity)
                                    ' Colour index 256 is ByLayer, so the entity takes the colour
                                    ' of the layer resolved below.
                                    CrtEnt.ColorIndex = 256
                                    '\\ Layer
                                    Dim CrtLay As String = MShLay
                                    ' A template such as "Roads_[TYPE]" with a record where
                                    ' TYPE=Main resolves to "Roads_Main"; placeholders that name
                                    ' no field stay as written.
                                    If PrpDic.ContainsKey("Layer") Then
                                        CrtLay = PrpDic("Layer")
                                        If CrtLay.Contains("[") AndAlso CrtLay.Contains("]") Then
                                            ' FldDic keeps the original field names; each entity's
                                            ' translation is made on its own copy further down.
                                            For Each FldPar As KeyValuePair(Of String, String) In FldDic
                                                CrtLay = CrtLay.Replace("[" & FldPar.Key & "]", FldPar.Value)
                                            Next
                                        End If
                                    End If
                                    ' LayerAdd receives the resolved name for each entity, so
                                    ' records with different field values can land on different
                                    ' layers.
                                    CrtEnt.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs(), CrtLay, -1)

                                    '\\ Translate
                                    Dim EntDic As New Dictionary(Of String, String)(FldDic)
                                    ' Keys are renamed into TraNew and copied back, and keys with
                                    ' no translation are kept as they are. For example, if TraDic
                                    ' maps NAME_1 to Name, the record key NAME_1 becomes Name,
                                    ' matching the field declared earlier under the same mapping.
                                    If TraDic.Count > 0 Then
                                        Dim TraNew As New Dictionary(Of String, String)
                                        For Each FldPar As KeyValuePair(Of String, String) In EntDic
                                            Dim NewKey As String = FldPar.Key
                                            Dim NewVal As String = FldPar.Value
                                            If TraDic.ContainsKey(NewKey) Then NewKey = TraDic(NewKey)
                                            TraNew.Add(NewKey, NewVal)
                                        Next
                                        EntDic.Clear()
                                        For Each NewPar As KeyValuePair(Of String, String) In TraNew
                                            EntDic.Add(NewPar.Key, NewPar.Value)
                                        Next
                                    End If

                                    '\\ Field Data
                                    Call EntityData.SetDataDict(EntIdn, DatTbl, EntDic)

                                    '\\ Hyperlink
                                    Call ImportHyperCheck(CrtEnt, EntDic)

                                Next

                                ' The record's ids join the file's list only after each of them
                                ' has been styled and given data.
                                ImpIds.AddRange(ImpTmp.ToArray)

                            End If
                        Next
                        ' The group key is the table name plus a two-digit shape code; for
                        ' example, table "rivers" with code 3 gives "rivers (03)".
                        GrpDic.Add(ImpTbl & " (" & Shp.FileCode.ToString("00") & ")", ImpIds)
                    End Using
                End If
            Next

            ' Clearing the current cell ends the per-record highlight once all rows are done.
            ImpGrd.CurrentCell = Nothing
            Call GenSystem.DoEvents()

            ' Groups are created inside the same transaction, so they commit together with the
            ' entities they hold.
            If ImpGrp.Checked Then
                For Each GrpPar As KeyValuePair(Of String, List(Of acb.ObjectId)) In GrpDic
                    Dim GrpDsc As String = "AlreMex Shapefile Manager Group"
                    Dim GrpTmp As acb.Group = SupExtGroup.GroupAdd(GrpPar.Key, GrpDsc)
                    SupExtGroup.AddObjectIds(GrpTmp, GrpPar.Value)
                Next
                Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Handle Information Stored in Drawing.", True)
            End If

            '\\ Commit Transaction
            tr.Commit()
        End Using
        ' Elapsed time is measured from the click and shown in seconds with four decimals.
        Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Processing Folder ... " & Now.Subtract(DteBeg).TotalSeconds.ToString("0.0000 Seconds"), True)
        Call GenSystem.DoEvents()

        '\\ Exit On success
        If GenStrings.IsValid(ErrStr) = True Then
            ' When GenStrings.IsValid accepts ErrStr, the text is shown with an exclamation icon
            ' and the form stays open; otherwise the form closes.
            MsgBox(ErrStr, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
        Else
            Me.Close()
        End If

    End Sub

End Class
