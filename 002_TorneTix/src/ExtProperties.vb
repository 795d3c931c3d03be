Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp

Public Module ExtProperties
    '##################################################################################################
    Public Function GetDataSet(ByVal OidLst As List(Of ObjectId)) As DataSet
        '################################################################################################
        ' Given a list of ObjectIDs return us an intelligent data set
        ' We prefer to go with an intelligent data set than attempting to figure out the object type structure
        ' Our current technique uses the class name
        Dim DatSet As DataSet = New DataSet(DwgName(ActEdt).ToUpper.Replace(".DWG", ""))
        ' Each id adds one row, and ids of the same class share a table: three lines and one
        ' circle give an AcDbLine table with three rows and an AcDbCircle table with one. The
        ' DataSet is named after the active drawing, uppercased with .DWG removed, so Site.dwg
        ' gives SITE.
        For Each TmpId As ObjectId In OidLst
            ' The runtime class name, such as AcDbLine, becomes the table name. PutDataSet later
            ' writes to an object only when its class equals its table's name, so the two must
            ' stay in step.
            Dim TabNam As String = TmpId.ObjectClass.Name

            ' Use our  function call above to capture the properties of this
            Dim TmpDict As Dictionary(Of String, Object) = PropertyDetails(TmpId)
            Dim DatSetTab As DataTable = Nothing
            ' A table is created the first time a class is seen and reused afterwards. Tables.Add
            ' returns the new table, so both branches leave DatSetTab pointing at this class's
            ' table.
            If Not DatSet.Tables.Contains(TabNam) Then
                DatSetTab = DatSet.Tables.Add(TabNam)
            Else
                DatSetTab = DatSet.Tables.Item(TabNam)
            End If
            ' First we establish the table and column structures
            For Each KvPr As KeyValuePair(Of String, Object) In TmpDict
                ' Each key is split on the bar into name, type letter and access flag, so
                ' Center.X|D|RW gives a Double column named Center.X with caption RW. PutDataSet
                ' reads that caption to skip read-only columns.
                Dim ColNamLst As New List(Of String)(KvPr.Key.Split(CChar("|")))
                ' A column is added only the first time it is seen, so a class whose objects yield
                ' different keys ends up with the union of all of them. Block references with
                ' different attribute tags are one such case, and earlier rows keep DBNull in
                ' columns added after them.
                If Not DatSetTab.Columns.Contains(ColNamLst.Item(0)) Then
                    Dim DatSetColumn As New DataColumn
                    DatSetColumn.ColumnName = ColNamLst.Item(0)
                    Select Case ColNamLst.Item(1)
                        Case "B" : DatSetColumn.DataType = GetType(Boolean)
                        Case "D" : DatSetColumn.DataType = GetType(Double)
                        Case "I" : DatSetColumn.DataType = GetType(Integer)
                        Case "S" : DatSetColumn.DataType = GetType(String)
                    End Select
                    DatSetColumn.Caption = ColNamLst.Item(2)
                    DatSetTab.Columns.Add(DatSetColumn)
                End If
            Next
            ' Then we throw in our row
            Dim RowTab As DataTable = DatSet.Tables.Item(TabNam)
            ' Rows.Add with no values appends an empty row, which is then filled cell by cell by
            ' column name. The column's type was fixed by whichever object first created that
            ' column.
            Dim TmpRow As DataRow = RowTab.Rows.Add()
            For Each KvPr As KeyValuePair(Of String, Object) In TmpDict
                Dim ColNamLst As New List(Of String)(KvPr.Key.Split(CChar("|")))
                TmpRow.Item(ColNamLst.Item(0)) = KvPr.Value
            Next
        Next
        ' Time to send her back....
        Return DatSet
    End Function

    '##################################################################################################
    Public Function GetProperties(ByVal OidVal As ObjectId) As Dictionary(Of String, String)
        '################################################################################################
        ' Normally returns a list of properties for an object
        ' In this version all we are interested in are the properties
        Dim TmpDict As New Dictionary(Of String, String)
        ' Uses the same reader as GetDataSet but drops type and access. It keeps only the part of
        ' each key that GenStrings.SplitFirst returns for the bar separator, and the value's
        ' ToString text, so doubles and booleans arrive as their text forms.
        For Each KvPr As KeyValuePair(Of String, Object) In PropertyDetails(OidVal)
            Dim ColNam As String = GenStrings.SplitFirst(KvPr.Key, "|")
            Dim ColVal As String = KvPr.Value.ToString
            TmpDict.Add(ColNam, ColVal)
        Next
        Return TmpDict
    End Function

    '##################################################################################################
    Public Function PutDataSet(ByVal DatSet As DataSet) As Boolean
        '################################################################################################
        ' Used to alter entities in real time from a DataSet
        Dim RowCnt As Integer
        ' RowCnt counts rows whose handle resolves to an object of the table's class, while OidCnt
        ' counts individual values changed. One line with a new start X and start Y therefore adds
        ' one row and two changes.
        Dim OidCnt As Integer
        ' Collects the entities that received at least one change, for the selection made at the
        ' end.
        Dim OidLst As New List(Of ObjectId)
        For Each DatTab As DataTable In DatSet.Tables
            ' Tables without a Handle column are skipped entirely, because rows can only be
            ' matched to drawing objects by handle.
            If DatTab.Columns.Contains("Handle") Then
                For Each DatRow As DataRow In DatTab.Rows
                    Dim Handle As String = DatRow.Item("Handle")
                    ' ObjMix2Oid turns the handle text back into an object id. Rows whose id is
                    ' not valid are passed over without any message.
                    Dim TmpOid As ObjectId = ObjMix2Oid(Handle)
                    If TmpOid.IsValid Then
                        ' A handle that now belongs to a class other than the table's is skipped,
                        ' so columns are never applied to an object they were not read from.
                        ' ObjectId.GetObject works through the database's top transaction, so the
                        ' caller must have one open, and the edits below are kept only when it
                        ' commits.
                        If TmpOid.ObjectClass.Name.Equals(DatTab.TableName) Then
                            ' Well at least its handle valid and its a match to the table
                            ' Lets grab the AutoCAD Entity
                            Dim TmpEnt As Entity = TmpOid.GetObject(OpenMode.ForWrite)

                            ' Throw all the properties in a hash table for quick access
                            Dim TmpPropInfo() As PropertyInfo = TmpEnt.GetType().GetProperties()
                            ' Public properties are indexed by their exact, case-sensitive name
                            ' for the column lookup below. Attribute columns named by uppercase
                            ' tag therefore find a property only if one has that very name.
                            Dim TmpProps As New Dictionary(Of String, PropertyInfo)
                            For Each TmpPropInf As PropertyInfo In TmpPropInfo
                                TmpProps.Add(TmpPropInf.Name, TmpPropInf)
                            Next
                            ' Now lets cycle through the column sets
                            For ColCnt As Integer = 1 To DatTab.Columns.Count - 1
                                ' The loop starts at column 1, passing over column 0, which holds
                                ' the Handle because PropertyDetails adds that key first.
                                Dim ColNam As String = DatTab.Columns.Item(ColCnt).ColumnName
                                ' Columns whose caption is RO, as set by GetDataSet from the third
                                ' key part, are never written. Any other caption, including one on
                                ' a table built elsewhere, counts as editable.
                                Dim EdtOk As Boolean = IIf(DatTab.Columns.Item(ColCnt).Caption = "RO", False, True)
                                If EdtOk Then
                                    Dim PropsName As String = ColNam
                                    Dim SubName As String = ""
                                    ' A dotted name is split at its last dot into property and
                                    ' part: Center.X gives Center and X, and Rotation.A gives
                                    ' Rotation and the degree marker A. An undotted name keeps an
                                    ' empty part.
                                    If ColNam.Contains(".") Then
                                        ' It looks like some sort of hiarachy
                                        PropsName = ColNam.Substring(0, ColNam.LastIndexOf("."))
                                        SubName = ColNam.Substring(ColNam.LastIndexOf(".") + 1)
                                    End If
                                    ' Columns with no matching property, or whose property cannot
                                    ' be written, are left alone without notice.
                                    If TmpProps.ContainsKey(PropsName) Then
                                        Dim PropInfo As PropertyInfo = TmpProps.Item(PropsName)
                                        If PropInfo.CanWrite Then
                                            ' Now the fun really starts...
                                            ' We compare the values and developed transform commands if necessary
                                            ' We only overwrite if the values don't jive to a small percentage
                                            Select Case PropInfo.PropertyType.Name
                                                ' Only Double, Point2d, Point3d and String property
                                                ' types are written. Columns over Boolean, integer,
                                                ' enum or any other property type pass through
                                                ' unchanged.
                                                Case "Double"
                                                    Dim NewVal, OldVal As Double
                                                    ' Values are read and set by name through late
                                                    ' binding, not through the PropertyInfo found above.
                                                    OldVal = CDbl(CallByName(TmpEnt, PropsName, CallType.Get))
                                                    NewVal = CDbl(DatRow.Item(ColCnt))
                                                    ' The A part marks an angle held in degrees in the
                                                    ' table, converted back to radians here, so 90
                                                    ' becomes about 1.5708. Angles without the marker,
                                                    ' such as a raster image's Rotation or a hatch's
                                                    ' PatternAngle, stay in radians both ways.
                                                    NewVal = IIf(SubName = "A", NewVal * Math.PI / 180.0, NewVal)
                                                    ' Values within the 0.00001 tolerance passed to
                                                    ' GenDouble.FuzzEqual count as unchanged, so small
                                                    ' rounding from display or export does not cause a
                                                    ' write.
                                                    If Not GenDouble.FuzzEqual(NewVal, OldVal, 0.00001) Then
                                                        ' Well at least its a change
                                                        If TmpOid.ObjectClass.Name = "AcDbBlockReference" AndAlso PropsName = "Rotation" Then
                                                            ' A block reference's rotation is changed by
                                                            ' rotating it about its insertion point around the
                                                            ' world Z axis by the difference, not by setting the
                                                            ' property. Going from 30 to 45 degrees applies a
                                                            ' rotation of 15 degrees, expressed in radians.
                                                            Dim TmpBlkRef As BlockReference = TmpEnt
                                                            Dim RtnAngDbl As Double = NewVal - TmpBlkRef.Rotation
                                                            TmpBlkRef.TransformBy(Matrix3d.Rotation(RtnAngDbl, New Vector3d(0.0, 0.0, 1.0), TmpBlkRef.Position))
                                                        Else
                                                            ' Every other double property is set directly by
                                                            ' name.
                                                            CallByName(TmpEnt, PropsName, CallType.Set, NewVal)
                                                        End If
                                                        ' The id goes to CheckAdd for the final selection,
                                                        ' and OidCnt rises once for each changed value, not
                                                        ' once per entity.
                                                        CheckAdd(OidLst, TmpOid)
                                                        OidCnt += 1
                                                    End If
                                                Case "Point2d"
                                                    ' The current point is read afresh for each column,
                                                    ' so once X is set, the Y column starts from the
                                                    ' updated point. The coordinates of one row
                                                    ' therefore accumulate across its columns.
                                                    Dim OldPnt As Point2d = CallByName(TmpEnt, PropsName, CallType.Get)
                                                    Dim TmpDblLst As New List(Of Double)(New Double() {OldPnt.X, OldPnt.Y})
                                                    ' The part letter picks the coordinate by its
                                                    ' distance from X in character codes: X gives 0, Y
                                                    ' gives 1 and, for 3D points, Z gives 2. Only that
                                                    ' coordinate is replaced.
                                                    TmpDblLst.Item(Asc(SubName) - Asc("X")) = DatRow.Item(ColCnt)
                                                    Dim NewPnt As New Point2d(TmpDblLst.Item(0), TmpDblLst.Item(1))
                                                    ' Both points are rounded to 5 places by
                                                    ' SupExtPoint2d.Rounded before they are compared, so
                                                    ' differences finer than that are not written.
                                                    If Not SupExtPoint2d.Rounded(NewPnt, 5).Equals(SupExtPoint2d.Rounded(OldPnt, 5)) Then
                                                        CallByName(TmpEnt, PropsName, CallType.Set, NewPnt)
                                                        CheckAdd(OidLst, TmpOid)
                                                        OidCnt += 1
                                                    End If
                                                Case "Point3d"
                                                    ' Follows the 2D case with three coordinates, so a
                                                    ' Center.Z column replaces index 2.
                                                    Dim OldPnt As Point3d = CallByName(TmpEnt, PropsName, CallType.Get)
                                                    Dim TmpDblLst As New List(Of Double)(New Double() {OldPnt.X, OldPnt.Y, OldPnt.Z})
                                                    TmpDblLst.Item(Asc(SubName) - Asc("X")) = DatRow.Item(ColCnt)
                                                    Dim NewPnt As New Point3d(TmpDblLst.Item(0), TmpDblLst.Item(1), TmpDblLst.Item(2))
                                                    If Not SupExtPoint3d.Rounded(NewPnt, 5).Equals(SupExtPoint3d.Rounded(OldPnt, 5)) Then
                                                        CallByName(TmpEnt, PropsName, CallType.Set, NewPnt)
                                                        CheckAdd(OidLst, TmpOid)
                                                        OidCnt += 1
                                                    End If
                                                Case "String"
                                                    Dim OldTxt, NewTxt As String
                                                    OldTxt = CallByName(TmpEnt, PropsName, CallType.Get)
                                                    NewTxt = DatRow.Item(ColCnt)
                                                    ' The comparison is exact and case-sensitive, so a
                                                    ' change of letter case alone counts as a change and
                                                    ' is written.
                                                    If Not NewTxt.Equals(OldTxt) Then
                                                        CallByName(TmpEnt, PropsName, CallType.Set, NewTxt)
                                                        CheckAdd(OidLst, TmpOid)
                                                        OidCnt += 1
                                                    End If
                                            End Select
                                        End If
                                    End If
                                End If
                            Next ' from ColCnt As Integer = 1 To DatTab.Columns.Count - 1
                            ' SupExtEntity.Update runs once for each matched row, after all its
                            ' columns, whether or not any value changed.
                            SupExtEntity.Update(TmpEnt)
                            RowCnt += 1
                        End If ' TmpOid.ObjectClass.Name = DatTab.TableName
                    End If ' TmpOid.IsValid 
                Next ' For Each DatRow As DataRow In DatTab.Rows
            End If ' DatTab.Columns.Contains("Handle")
        Next ' For Each DatTab As DataTable In DatSet.Tables

        ' The message reports matched rows and changed values: two rows with three edited
        ' coordinates print (2) and (3).
        EchoString(ActEdt, "DS: Total of (" & CStr(RowCnt) & ") Valid Handles (" & CStr(OidCnt) & ") Changes Processed.", True)
        ' Changed entities are selected in the editor, and SetSelection is not called when nothing
        ' changed.
        If OidLst.Count > 0 Then SetSelection(ActEdt, OidLst)
        ' True when at least one value was changed.
        Return OidCnt > 0
    End Function

    '##################################################################################################
    Private Function PropertyDetails(ByVal OidVal As ObjectId) As Dictionary(Of String, Object)
        '################################################################################################
        ' Normally returns a list of properties for an object
        ' In this version all we are interested in are the properties
        Dim TypeNam As String = OidVal.ObjectClass.Name
        ' Keys follow name|type|access. GetDataSet splits them into column name, column type and
        ' caption, and PutDataSet relies on the RO caption and on the dotted name to decide what
        ' to write.
        Dim TmpDict As New Dictionary(Of String, Object)
        ' Notes here <ColumName>|<ColumnType>|ReadOnly
        TmpDict.Add("Handle|S|RO", SupExtObjectId.HandleString(OidVal))
        ' Each object gets Handle first and Layer last, with class-specific fields in between for
        ' the class names listed here. AcDbPolygonMesh and any unlisted class add nothing, leaving
        ' only Handle and Layer.
        Select Case TypeNam
            Case "AcDbArc" ' Last edit 6/22/2015
                ' Each object is opened read-only through ObjectId.GetObject, which needs an open
                ' top transaction. Arc angles are exported in degrees under .A names so that
                ' PutDataSet can convert them back.
                Using TmpEnt As Arc = OidVal.GetObject(OpenMode.ForRead)
                    TmpDict.Add("Area|D|RO", TmpEnt.Area)
                    TmpDict.Add("Center.X|D|RW", TmpEnt.Center.X)
                    TmpDict.Add("Center.Y|D|RW", TmpEnt.Center.Y)
                    TmpDict.Add("Center.Z|D|RW", TmpEnt.Center.Z)
                    TmpDict.Add("EndAngle.A|D|RW", GenConvert.Rad2Deg(TmpEnt.EndAngle))
                    TmpDict.Add("Radius|D|RW", TmpEnt.Radius)
                    TmpDict.Add("StartAngle.A|D|RW", GenConvert.Rad2Deg(TmpEnt.StartAngle))
                    TmpDict.Add("Thickness|D|RW", TmpEnt.Thickness)
                End Using
            Case "AcDbBlockReference" 'Last Edit 2/11/2015
                Using TmpEnt As BlockReference = OidVal.GetObject(OpenMode.ForRead)
                    TmpDict.Add("Name|S|RW", TmpEnt.Name)
                    TmpDict.Add("Position.X|D|RW", TmpEnt.Position.X)
                    TmpDict.Add("Position.Y|D|RW", TmpEnt.Position.Y)
                    TmpDict.Add("Position.Z|D|RW", TmpEnt.Position.Z)
                    TmpDict.Add("Rotation.A|D|RW", GenConvert.Rad2Deg(TmpEnt.Rotation))
                    ' going to have to reverse engineer all the attributes
                    For Each TmpObjOid As Object In TmpEnt.AttributeCollection
                        ' The collection yields object ids as plain objects, converted back here
                        ' before each attribute is opened.
                        Dim TmpAttOid As ObjectId = TmpObjOid
                        Dim TmpAttBRf As AttributeReference = TmpAttOid.GetObject(OpenMode.ForRead)
                        Dim AttKey As String = TmpAttBRf.Tag.ToUpper & "|S|RW"
                        ' Tags are uppercased, and a tag that repeats has its texts joined with a
                        ' single space, so two NOTE attributes holding A and B give NOTE with the
                        ' value A B.
                        If TmpDict.ContainsKey(AttKey) Then
                            TmpDict.Item(AttKey) += " " & TmpAttBRf.TextString
                        Else
                            TmpDict.Add(AttKey, TmpAttBRf.TextString)
                        End If
                    Next
                End Using
            Case "AcDbCircle"
                Using TmpEnt As Circle = OidVal.GetObject(OpenMode.ForRead)
                    TmpDict.Add("Area|D|RO", TmpEnt.Area)
                    TmpDict.Add("Center.X|D|RW", TmpEnt.Center.X)
                    TmpDict.Add("Center.Y|D|RW", TmpEnt.Center.Y)
                    TmpDict.Add("Center.Z|D|RW", TmpEnt.Center.Z)
                    TmpDict.Add("Radius|D|RW", TmpEnt.Radius)
                    ' Circumference and Diameter are exported read-only, leaving Radius as the
                    ' editable size.
                    TmpDict.Add("Circumference|D|RO", TmpEnt.Circumference)
                    TmpDict.Add("Diameter|D|RO", TmpEnt.Diameter)
                    TmpDict.Add("Thickness|D|RW", TmpEnt.Thickness)
                End Using
            Case "AcDbFace"
                Using TmpEnt As Face = OidVal.GetObject(OpenMode.ForRead)
                    TmpDict.Add("IsPlanar|B|RO", TmpEnt.IsPlanar)
                End Using
            Case "AcDbHatch"
                Using TmpEnt As Hatch = OidVal.GetObject(OpenMode.ForRead)
                    TmpDict.Add("Area|D|RO", TmpEnt.Area)
                    ' Annotative and PatternType are exported as their text forms in read-only S
                    ' columns.
                    TmpDict.Add("Annotative|S|RO", TmpEnt.Annotative.ToString)
                    TmpDict.Add("Elevation|D|RW", TmpEnt.Elevation)
                    TmpDict.Add("IsPlanar|B|RO", TmpEnt.IsPlanar)
                    TmpDict.Add("Origin.X|D|RW", TmpEnt.Origin.X)
                    TmpDict.Add("Origin.Y|D|RW", TmpEnt.Origin.Y)
                    ' PatternAngle carries no .A marker, so it stays in radians in the table.
                    TmpDict.Add("PatternAngle|D|RW", TmpEnt.PatternAngle)
                    TmpDict.Add("PatternScale|D|RW", TmpEnt.PatternScale)
                    TmpDict.Add("PatternName|S|RO", TmpEnt.PatternName)
                    TmpDict.Add("PatternType|S|RO", TmpEnt.PatternType.ToString)
                End Using
            Case "AcDbLeader"
                Using TmpEnt As Leader = OidVal.GetObject(OpenMode.ForRead)
                    TmpDict.Add("StartPoint.X|D|RW", TmpEnt.StartPoint.X)
                    TmpDict.Add("StartPoint.Y|D|RW", TmpEnt.StartPoint.Y)
                    TmpDict.Add("StartPoint.Z|D|RW", TmpEnt.StartPoint.Z)
                End Using
            Case "AcDbLine"
                Using TmpEnt As Line = OidVal.GetObject(OpenMode.ForRead)
                    TmpDict.Add("Angle.A|D|RO", GenConvert.Rad2Deg(TmpEnt.Angle))
                    TmpDict.Add("Length|D|RO", TmpEnt.Length)
                    TmpDict.Add("StartPoint.X|D|RW", TmpEnt.StartPoint.X)
                    TmpDict.Add("StartPoint.Y|D|RW", TmpEnt.StartPoint.Y)
                    TmpDict.Add("StartPoint.Z|D|RW", TmpEnt.StartPoint.Z)
                    TmpDict.Add("EndPoint.X|D|RW", TmpEnt.EndPoint.X)
                    TmpDict.Add("EndPoint.Y|D|RW", TmpEnt.EndPoint.Y)
                    TmpDict.Add("EndPoint.Z|D|RW", TmpEnt.EndPoint.Z)
                    TmpDict.Add("Thickness|D|RW", TmpEnt.Thickness)
                End Using
            Case "AcDbMline"
                Using TmpEnt As Mline = OidVal.GetObject(OpenMode.ForRead)
                    TmpDict.Add("Closed|B|RW", TmpEnt.IsClosed)
                    TmpDict.Add("NumberOfVertices|I|RO", TmpEnt.NumberOfVertices)
                    TmpDict.Add("Scale|D|RW", TmpEnt.Scale)
                End Using
            Case "AcDbMLeader"
                Using TmpEnt As MLeader = OidVal.GetObject(OpenMode.ForRead)
                    TmpDict.Add("ArrowSize|D|RW", TmpEnt.ArrowSize)
                    TmpDict.Add("BlockScale.X|D|RW", TmpEnt.BlockScale.X)
                    TmpDict.Add("BlockScale.Y|D|RW", TmpEnt.BlockScale.Y)
                    TmpDict.Add("BlockScale.Z|D|RW", TmpEnt.BlockScale.Z)
                    TmpDict.Add("TextHeight|D|RW", TmpEnt.TextHeight)
                    TmpDict.Add("TextLocation.X|D|RW", TmpEnt.TextLocation.X)
                    TmpDict.Add("TextLocation.Y|D|RW", TmpEnt.TextLocation.Y)
                    TmpDict.Add("TextLocation.Z|D|RW", TmpEnt.TextLocation.Z)
                End Using
            Case "AcDbMText" ' Last Edit 2/11/2015
                Using TmpEnt As MText = OidVal.GetObject(OpenMode.ForRead)
                    TmpDict.Add("ActualHeight|D|RO", TmpEnt.ActualHeight)
                    TmpDict.Add("ActualWidth|D|RO", TmpEnt.ActualWidth)
                    TmpDict.Add("Attachment|I|RW", TmpEnt.Attachment)
                    TmpDict.Add("Contents|S|RW", TmpEnt.Contents)
                    TmpDict.Add("Height|D|RW", TmpEnt.Height)
                    TmpDict.Add("Location.X|D|RW", TmpEnt.Location.X)
                    TmpDict.Add("Location.Y|D|RW", TmpEnt.Location.Y)
                    TmpDict.Add("Location.Z|D|RW", TmpEnt.Location.Z)
                    TmpDict.Add("Rotation.A|D|RW", GenConvert.Rad2Deg(TmpEnt.Rotation))
                    ' Text, the plain content, is read-only, while Contents, which carries the
                    ' formatting codes, is the editable one.
                    TmpDict.Add("Text|S|RO", TmpEnt.Text)
                    TmpDict.Add("Width|D|RW", TmpEnt.Width)
                End Using
            Case "AcDbPoint" '  Last Edit 5/5/2015
                Using TmpEnt As DBPoint = OidVal.GetObject(OpenMode.ForRead)
                    TmpDict.Add("Position.X|D|RW", TmpEnt.Position.X)
                    TmpDict.Add("Position.Y|D|RW", TmpEnt.Position.Y)
                    TmpDict.Add("Position.Z|D|RW", TmpEnt.Position.Z)
                    TmpDict.Add("Thickness|D|RW", TmpEnt.Thickness)
                End Using
            Case "AcDbPolyline"
                Using TmpEnt As Polyline = OidVal.GetObject(OpenMode.ForRead)
                    TmpDict.Add("Area|D|RO", TmpEnt.Area)
                    TmpDict.Add("Closed|B|RW", TmpEnt.Closed)
                    TmpDict.Add("ConstantWidth|D|RW", TmpEnt.ConstantWidth)
                    TmpDict.Add("Elevation|D|RW", TmpEnt.Elevation)
                    TmpDict.Add("Length|D|RW", TmpEnt.Length)
                    TmpDict.Add("NumberOfVertices|I|RO", TmpEnt.NumberOfVertices)
                    TmpDict.Add("Plinegen|B|RW", TmpEnt.Plinegen)
                    TmpDict.Add("Thickness|D|RW", TmpEnt.Thickness)
                End Using
            Case "AcDb2dPolyline"
                Using TmpEnt As Polyline2d = OidVal.GetObject(OpenMode.ForRead)
                    TmpDict.Add("Area|D|RO", TmpEnt.Area)
                    TmpDict.Add("Closed|B|RW", TmpEnt.Closed)
                    TmpDict.Add("ConstantWidth|D|RW", TmpEnt.ConstantWidth)
                    TmpDict.Add("Elevation|D|RW", TmpEnt.Elevation)
                    TmpDict.Add("Length|D|RO", TmpEnt.Length)
                    TmpDict.Add("Thickness|D|RW", TmpEnt.Thickness)
                End Using
            Case "AcDb3dPolyline"
                Using TmpEnt As Polyline3d = OidVal.GetObject(OpenMode.ForRead)
                    ' A closed 3D polyline's area is computed from its vertex points by
                    ' SupExtPoint3d.Area, and an open one gets 0.
                    TmpDict.Add("Area|D|RO", IIf(TmpEnt.Closed, SupExtPoint3d.Area(SupExtEntity.Points(TmpEnt, -1.0)), 0.0))
                    TmpDict.Add("Length|D|RO", TmpEnt.Length)
                End Using
            ' Polygon meshes are recognised but add no fields of their own.
            Case "AcDbPolygonMesh"
            Case "AcDbRasterImage"
                Using TmpEnt As RasterImage = OidVal.GetObject(OpenMode.ForRead)
                    TmpDict.Add("Position.X|D|RW", TmpEnt.Position.X)
                    TmpDict.Add("Position.Y|D|RW", TmpEnt.Position.Y)
                    TmpDict.Add("Position.Z|D|RW", TmpEnt.Position.Z)
                    TmpDict.Add("Brightness|D|RW", TmpEnt.Brightness)
                    TmpDict.Add("Contrast|D|RW", TmpEnt.Contrast)
                    TmpDict.Add("Fade|D|RW", TmpEnt.Fade)
                    TmpDict.Add("Height|D|RW", TmpEnt.Height)
                    TmpDict.Add("ImageHeight|D|RW", TmpEnt.ImageHeight)
                    TmpDict.Add("ImageTransparency|B|RW", TmpEnt.ImageTransparency)
                    TmpDict.Add("ImageWidth|D|RW", TmpEnt.ImageWidth)
                    TmpDict.Add("IsClipped|B|RW", TmpEnt.IsClipped)
                    TmpDict.Add("Name|S|RW", TmpEnt.Name)
                    TmpDict.Add("Path|S|RW", TmpEnt.Path)
                    ' A raster image's Rotation is exported in radians, without the .A marker.
                    TmpDict.Add("Rotation|D|RW", TmpEnt.Rotation)
                    TmpDict.Add("Scale.X|D|RW", TmpEnt.Scale.X)
                    TmpDict.Add("Scale.Y|D|RW", TmpEnt.Scale.Y)
                    TmpDict.Add("ShowImage|B|RW", TmpEnt.ShowImage)
                    TmpDict.Add("Width|D|RW", TmpEnt.Width)
                End Using
            Case "AcDbSpline"
                Using TmpEnt As Spline = OidVal.GetObject(OpenMode.ForRead)
                    TmpDict.Add("Area|D|RO", TmpEnt.Area)
                    TmpDict.Add("Closed|B|RO", TmpEnt.Closed)
                    TmpDict.Add("Degree|D|RO", TmpEnt.Degree)
                    TmpDict.Add("IsPlanar|B|RO", TmpEnt.IsPlanar)
                    TmpDict.Add("IsRational|B|RO", TmpEnt.IsRational)
                    TmpDict.Add("NumControlPoints|I|RO", TmpEnt.NumControlPoints)
                End Using
            Case "AcDbTable"
                Using TmpEnt As Table = OidVal.GetObject(OpenMode.ForRead)
                    TmpDict.Add("Position.X|D|RW", TmpEnt.Position.X)
                    TmpDict.Add("Position.Y|D|RW", TmpEnt.Position.Y)
                    TmpDict.Add("Position.Z|D|RW", TmpEnt.Position.Z)
                    TmpDict.Add("Height|D|RW", TmpEnt.Height)
                    TmpDict.Add("Rotation.A|D|RW", GenConvert.Rad2Deg(TmpEnt.Rotation))
                    TmpDict.Add("BreakEnabled|B|RW", TmpEnt.BreakEnabled)
                End Using
            Case "AcDbText"
                Using TmpEnt As DBText = OidVal.GetObject(OpenMode.ForRead)
                    TmpDict.Add("AlignmentPoint.X|D|RW", TmpEnt.AlignmentPoint.X)
                    TmpDict.Add("AlignmentPoint.Y|D|RW", TmpEnt.AlignmentPoint.Y)
                    TmpDict.Add("AlignmentPoint.Z|D|RW", TmpEnt.AlignmentPoint.Z)
                    TmpDict.Add("Position.X|D|RW", TmpEnt.Position.X)
                    TmpDict.Add("Position.Y|D|RW", TmpEnt.Position.Y)
                    TmpDict.Add("Position.Z|D|RW", TmpEnt.Position.Z)
                    TmpDict.Add("Height|D|RW", TmpEnt.Height)
                    TmpDict.Add("Rotation.A|D|RW", GenConvert.Rad2Deg(TmpEnt.Rotation))
                    TmpDict.Add("TextString|S|RW", TmpEnt.TextString)
                End Using
        End Select
        ' These last properties are becoming more common on all entities tend to have a data sheet
        Using TmpEnt As Entity = OidVal.GetObject(OpenMode.ForRead)
            ' Layer is read through the Entity base type, so every id passed in must be an entity.
            ' It is the last key added for every object.
            TmpDict.Add("Layer|S|RW", TmpEnt.Layer)
        End Using

        Return TmpDict
    End Function

    '##################################################################################################
    Public Function DxfNameDict() As Dictionary(Of String, String)
        '################################################################################################
        ' Lists the dictionary conversion between AutoCAD Class Names and Language agnostic DXF Names
        ' but since they don't all match we must attempt a conversion to avoid duplication
        ' Please observe that multiple AcDb names for ONE DXF name

        ' This data table is used to convert the class-type names of AutoCad to the language
        ' agnostic dxf names, available as AutoCad properties  in AutoLisp.
        ' consult the <AutoCadDir>\WebDev\ROH\Dxf\DXF.html file for reference in AutoCAD
        ' Please observe that there is multiple AcDb names for ONE DXF name
        ' consult object enablers classTypes.hsl (This allows LispEd to highlight)
        Dim NamDict As New Dictionary(Of String, String)
        ' A new dictionary is built on each call. Several class names share one DXF name, such as
        ' POLYLINE for 2D polylines, 3D polylines and polygon meshes, so the map goes from class
        ' to DXF name but cannot be inverted without losing classes.
        NamDict.Add("AcDbArc", "ARC")
        NamDict.Add("AcDbBlockReference", "INSERT")
        NamDict.Add("AcDbCircle", "CIRCLE")
        NamDict.Add("AcDbFace", "3DFACE")
        NamDict.Add("AcDbFcf", "TOLERANCE")
        NamDict.Add("AcDbGeoPositionMarker", "POSITIONMARKER")
        NamDict.Add("AcDbHatch", "HATCH")
        NamDict.Add("AcDbLeader", "LEADER")
        NamDict.Add("AcDbLine", "LINE")
        NamDict.Add("AcDbMLeader", "MULTILEADER")
        NamDict.Add("AcDbMline", "MLINE")
        NamDict.Add("AcDbMText", "MTEXT")
        NamDict.Add("AcDbPoint", "POINT")
        ' The lightweight polyline class maps to LWPOLYLINE, while the 2D polyline class maps to
        ' POLYLINE.
        NamDict.Add("AcDbPolyline", "LWPOLYLINE")
        NamDict.Add("AcDb2dPolyline", "POLYLINE")
        NamDict.Add("AcDb3dPolyline", "POLYLINE")
        NamDict.Add("AcDbPolygonMesh", "POLYLINE")
        NamDict.Add("AcDbRasterImage", "IMAGE")
        NamDict.Add("AcDbRegion", "REGION")
        NamDict.Add("AcDbSpline", "SPLINE")
        NamDict.Add("AcDbTrace", "TRACE")
        NamDict.Add("AcDbTable", "ACAD_TABLE")
        NamDict.Add("AcDbText", "TEXT")
        ' AECC Properties
        NamDict.Add("AeccDbAlignment", "AECC_ALIGNMENT")
        NamDict.Add("AeccDbCatchmentArea", "AECC_CATCHMENT")
        NamDict.Add("AeccDbCogoPoint", "AECC_COGO_POINT")
        NamDict.Add("AeccDbFace", "AECC_PARCEL")
        NamDict.Add("AeccDbFeatureLine", "AECC_FEATURE_LINE")
        NamDict.Add("AeccDbFitting", "AECC_FITTING")
        NamDict.Add("AeccDbPipe", "AECC_PIPE")
        NamDict.Add("AeccDbPressurePipe", "AECC_PRESSUREPIPE")
        NamDict.Add("AeccDbSampleLine", "AECC_SAMPLE_LINE")
        NamDict.Add("AeccDbStructure", "AECC_STRUCTURE")
        ' This may be a little shakey but we are just going to lump all the dimensions together
        NamDict.Add("AcDb2LineAngularDimension", "DIMENSION")
        NamDict.Add("AcDb3PointAngularDimension", "DIMENSION")
        NamDict.Add("AcDbAlignedDimension", "DIMENSION")
        NamDict.Add("AcDbOrdinateDimension", "DIMENSION")
        NamDict.Add("AcDbRadialDimension", "DIMENSION")
        NamDict.Add("AcDbRotatedDimension", "DIMENSION")
        ' Dictionary.Add throws on a repeated key, so each class name may appear only once in this
        ' list.
        Return NamDict
    End Function


End Module
