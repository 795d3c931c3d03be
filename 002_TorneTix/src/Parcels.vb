' Keeps land parcels as named groups in the drawing's group dictionary, each stored under the
' DSPS_ prefix followed by the parcel name. Most methods read
' ActDbs.TransactionManager.TopTransaction or open objects through ObjectId.GetObject, so a caller
' must already have a transaction running. CollectLabels starts and commits its own transaction,
' and DescGet brackets its work with TransPush and TransPop. GetData turns a group's members into
' a boundary polyline, lines it up with a member block reference and packs the results into a
' ParcelInfo, optionally with extended data. SetExtended writes key/value pairs as xdata on the
' group under DatAid, and GetExtended reads them back in the same layout.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports DotNetSupp
Imports SupExtDatabase
Imports SupExtEditor
Imports SupExtMath
Imports SupExtPoint3d
Imports SupExtPolyline
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports SupExtCurve
Imports SupExtBlockRef

Public Module Parcels 'Manage parcel groups

    'Parcel Data Structures
    Public Structure ParcelInfo 'Defines a PARCEL
        Public AddVal As String 'Parcel reference
        ''' <summary>
        ''' Taken from Polyline.Area of the boundary in GetData, so it is in square drawing units.
        ''' </summary>
        Public AreVal As Double 'Area value
        ''' <summary>
        ''' Set by GetData from the Centroid helper over the boundary's points, using
        ''' CentroidMethod.AlwaysInside.
        ''' </summary>
        Public CenPnt As Point3d 'Center point
        ''' <summary>
        ''' True when SupExtPoint3d.ClockWise reports the boundary's vertices as clockwise. GetData
        ''' reads it after any origin shift or reversal, so it reflects the final direction.
        ''' </summary>
        Public ClkWis As Boolean 'Direction value
        ''' <summary>
        ''' GetData leaves both colours, LabPnt and the label fields at their defaults.
        ''' </summary>
        Public ColBdr As System.Drawing.Color 'Border Color of Filled Objects
        Public ColFil As System.Drawing.Color 'Fill Color of Polyline
        ''' <summary>
        ''' Copied from the group's Description, so it matches what DescGet returns for the same
        ''' parcel.
        ''' </summary>
        Public DesVal As String 'Description string
        Public LabPnt As Point3d 'Label Point 
        ''' <summary>
        ''' GetData first stores the polyline member's id here and then overwrites it with the
        ''' group's own id once a boundary exists, so callers get the group id in that case.
        ''' </summary>
        Public ObjOid As ObjectId 'Point to the Polyline 
        ''' <summary>
        ''' Counts every entity id in the group, including block references and members of types
        ''' GetData otherwise ignores.
        ''' </summary>
        Public ObjCnt As Integer  'Number of Objects totla in the Boundary Grooup
        Public ParNam As String 'Parcel name value
        Public ParNum As Integer 'Parcel Number
        Public PerVal As Double 'Perimeter value
        ''' <summary>
        ''' Either the group's own polyline member or one assembled from its arcs and lines by
        ''' SupExtObjectId.ToPolyline.
        ''' </summary>
        Public PlnObj As Polyline 'Reference to the Actual Polyline Object
        Public SitNam As String 'Site Name value
        Public TaxIdv As String 'Tax ID value
        ''' <summary>
        ''' Filled only when GetData is called with ExtDat True; otherwise it stays Nothing.
        ''' </summary>
        Public ExtDat As Dictionary(Of String, String)
        ''' <summary>
        ''' True only when GetData obtained a boundary polyline. A group with no polyline and at
        ''' most two arcs or lines comes back False, with only ObjCnt and DesVal set, plus ExtDat if
        ''' it was requested.
        ''' </summary>
        Public ValPar As Boolean
    End Structure
    '
    Private Const ParPre = "DSPS_" 'Parcel Group Prefix
    ''' <summary>
    ''' Resolves to DSPS_EXTDATA, the registered application name for parcel xdata. The DSPS_ prefix
    ''' is five characters long, which List relies on when it strips it with Substring(5).
    ''' </summary>
    Private Const DatAid = ParPre & "EXTDATA" 'Parcle extended Data APPID

#Region "All Parcels"
    'PUBLICS-------------------------------------------------------------------
    Public Function AddByName(ByVal ParNam As String, Optional ByVal ParDes As String = "") As Boolean
        Dim RetBol = False
        Dim ParGrp As DBDictionary
        ' Group key: parcel 12 is stored as DSPS_12. Every other method builds the key the same
        ' way, so the prefix must stay in step across them.
        Dim ParGpn = ParPre & ParNam
        Dim CurTrn = ActDbs.TransactionManager.TopTransaction

        ' Requires an open top transaction. The dictionary is opened for write because a new entry
        ' may be added.
        ParGrp = CType(CurTrn.GetObject(ActDbs.GroupDictionaryId, OpenMode.ForWrite), DBDictionary)

        ' An existing name is left untouched and False is returned, so this never replaces a
        ' group.
        If Not ParGrp.Contains(ParGpn) Then 'Does not exist

            Using Acg As New Group(ParDes, True) 'KeepDeletedEntities = True
                ParGrp.SetAt(ParGpn, Acg)
                ' The new group is handed to the caller's transaction after SetAt, so it is
                ' committed or rolled back together with the caller's other changes.
                CurTrn.AddNewlyCreatedDBObject(Acg, True)
                RetBol = True
            End Using 'Get rid of Acg object - leaving it in dictionary

        End If
        Return RetBol
    End Function
    '
    Public Function AddPolyline(ByVal ParNam As String, ByVal PlnOid As ObjectId, Optional ByVal ParDes As String = "") As ObjectId
        '
        ' AddPolyline       Adds A Polyline
        '
        '----------------------------------------------------------------------------------
        ' ARGIMENTS
        ' ParNam    .....Parcel Name
        ' PlnOid    .....Polyline Object Id
        ' ParDes    .....Group Description
        ' RETURN
        ' ObjectId  .....ObjectId of Polyline added to group
        '----------------------------------------------------------------------------------

        Dim RetObj = ObjectId.Null 'Empty
        Dim ParGrp As DBDictionary
        Dim ParGpn = ParPre & ParNam
        Dim CurTrn = ActDbs.TransactionManager.TopTransaction
        ' ObjectId.GetObject also works through the top transaction, so one must be open here too.
        ParGrp = ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite)

        ' If the name is taken, nothing is created and the polyline is not appended; the caller
        ' gets ObjectId.Null.
        If Not ParGrp.Contains(ParGpn) Then 'Does not exist
            Dim ParGrpObj = New Group(ParDes, True) 'KeepDeletedEntities = True

            Try
                ParGrp.SetAt(ParGpn, ParGrpObj)
                CurTrn.AddNewlyCreatedDBObject(ParGrpObj, True)
                ' The polyline is appended only after the group has been placed in the dictionary
                ' and added to the transaction.
                ParGrpObj.Append(PlnOid)
                ' The id returned is the dictionary entry for the key, which is the new group's id
                ' rather than the polyline's.
                RetObj = ParGrp.Item(ParGpn)
            Finally
                If ParGrpObj IsNot Nothing Then
                    ParGrpObj.Dispose()
                End If
            End Try

        End If

        Return RetObj

    End Function
    '
    Public Function CollectLabels() As List(Of SupExtEditor.PntLabType)
        Dim RetColl As New List(Of SupExtEditor.PntLabType)
        EchoString(ActEdt, "DS> Collecting Boundary Labels ... ", False)
        GenSystem.DoEvents()
        '
        Dim BdrFil As SelectionFilter
        Dim ParFil As New List(Of TypedValue)
        ' Type code 0 limits the selection to block references, and code 1001 limits it to those
        ' carrying xdata under the DSMW_UPDATE application name.
        ParFil.Add(New TypedValue(0, "INSERT"))
        ParFil.Add(New TypedValue(1001, "DSMW_UPDATE"))
        '
        BdrFil = New SelectionFilter(ParFil.ToArray)
        '
        Dim BdrRes = ActEdt.SelectAll(New SelectionFilter(ParFil.ToArray))

        If BdrRes.Value IsNot Nothing Then
            ' Opens its own transaction instead of relying on a caller's and commits it after the
            ' loop; nothing is modified inside it.
            Using Otr = ActDbs.TransactionManager.StartTransaction
                For Each ELmOid As ObjectId In BdrRes.Value.GetObjectIds
                    Dim BlkTb As BlockReference = CType(ELmOid.GetObject(OpenMode.ForRead), BlockReference)
                    Dim BlkAtr = SupExtBlockRef.GetAttributes(BlkTb)
                    ' Only blocks with both TOPLINE and BOTLINE attributes produce a label; any
                    ' other block is skipped.
                    If BlkAtr.ContainsKey("TOPLINE") AndAlso _
                       BlkAtr.ContainsKey("BOTLINE") Then
                        Dim LabPnt = BlkTb.Position
                        ' The ??? placeholder never survives, because both branches of the
                        ' ordering test below assign LabStr.
                        Dim LabStr = "???"
                        ' For a dynamic block with Angle and Distance properties, the label moves
                        ' to the midpoint of that distance along the angle. For example, Distance
                        ' 40 puts it 20 units from the insertion point, in the direction
                        ' Math2Azimuth gives for Angle. Otherwise the label stays at the insertion
                        ' point.
                        If BlkTb.IsDynamicBlock Then
                            Dim BlkPro = SupExtBlockRef.GetProperties(BlkTb)
                            If BlkPro.ContainsKey("Angle") AndAlso _
                               BlkPro.ContainsKey("Distance") Then
                                Dim LabDir = Math2Azimuth(GenStrings.ToDouble(BlkPro("Angle")))
                                Dim LabDis = GenStrings.ToDouble(BlkPro("Distance"))
                                LabPnt = PntPolar(BlkTb.Position, LabDir, GenDouble.MultiplyBy(LabDis, 0.5), Double.MinValue)
                            End If
                        End If
                        Dim TopLin = BlkAtr.Item("TOPLINE")
                        Dim BotLin = BlkAtr.Item("BOTLINE")
                        ' When TOPLINE is not numeric and BOTLINE is, the text reads top then
                        ' bottom; in every other case bottom comes first. For example, TOPLINE LOT
                        ' with BOTLINE 12 gives LOT 12, while two non-numeric lines give BOTLINE
                        ' then TOPLINE, as long as the strip helpers leave those strings
                        ' unchanged.
                        If Not IsNumeric(StripSpecial(TopLin, "")) And _
                           IsNumeric(StripSpecial(BotLin, "")) Then
                            LabStr = StripSpaces(TopLin) & " " & StripSpecial(BotLin, ".")
                        Else
                            LabStr = StripSpecial(BotLin, ".") & " " & StripSpaces(TopLin)
                        End If
                        Dim PntLab As New SupExtEditor.PntLabType
                        With PntLab
                            .PntLoc = LabPnt
                            .LabStr = LabStr
                        End With
                        RetColl.Add(PntLab)
                    End If
                Next
                Otr.Commit()
            End Using

        End If

        EchoString(ActEdt, "DS> Collecting Boundary Labels ... Done.", True)
        GenSystem.DoEvents()
        Return RetColl

    End Function
    '
    Public Function GetData(ByVal ParNam As String, Optional ByVal ExtDat As Boolean = False) As ParcelInfo
        '
        Dim RetGrp As New ParcelInfo
        Dim ObjOid As ObjectId
        Dim ObjLst As List(Of ObjectId)
        Dim ObjPnt As New Point3d
        Dim ObjRot As Double = Double.MinValue
        Dim ParGpn = ParPre & ParNam
        Dim ParGrp As DBDictionary
        Dim CurTrn = ActDbs.TransactionManager.TopTransaction
        ' Uses the caller's top transaction. Read access is enough because nothing in the group is
        ' written here.
        ParGrp = CType(CurTrn.GetObject(ActDbs.GroupDictionaryId, OpenMode.ForRead), DBDictionary)
        ' Precondition: the parcel group must already exist, since the dictionary indexer is used
        ' directly here.
        Dim RetGrf As Group = CType(CurTrn.GetObject(ParGrp(ParGpn), OpenMode.ForRead), Group)
        '
        ObjLst = New List(Of ObjectId)(RetGrf.GetAllEntityIds)

        '###########################################################################################
        '                 Search List for the polyline and all the arcs
        Dim PlnOid As ObjectId = ObjectId.Null
        ' Lines go into this list as well as arcs, because both feed ToPolyline.
        Dim ArcLst As New List(Of ObjectId) 'Stores a list of all the arcs
        RetGrp.ObjCnt = ObjLst.Count
        RetGrp.DesVal = RetGrf.Description
        ' One pass sorts the members. A polyline is kept (the last one seen if there are several),
        ' arcs and lines are pooled for rebuilding, and a block reference's position and rotation
        ' anchor the boundary. Other entity types count only toward ObjCnt.
        For Each ObjOid In ObjLst
            Dim CurEnt = CType(ObjOid.GetObject(OpenMode.ForRead _
                        ), Entity)
            If TypeOf CurEnt Is Polyline Then 'It is the polyline
                PlnOid = ObjOid
            ElseIf TypeOf CurEnt Is Arc Then 'It is an arc
                ArcLst.Add(ObjOid)
            ElseIf TypeOf CurEnt Is BlockReference Then
                Dim BlkRef As BlockReference = CType(CurEnt, BlockReference)
                ObjPnt = BlkRef.Position
                ObjRot = BlkRef.Rotation
            ElseIf TypeOf CurEnt Is Line Then 'It is a line
                ArcLst.Add(ObjOid)
            End If
        Next

        '###########################################################################################
        '                  Find or Construct the Polyline
        Dim BndPln As Polyline = Nothing
        ' A polyline member takes priority, and any arcs and lines are then ignored.
        If PlnOid.IsValid Then 'Easy
            BndPln = CType(PlnOid.GetObject(OpenMode.ForRead), _
                      Polyline)
            RetGrp.ObjOid = PlnOid
        ElseIf ArcLst.Count > 2 Then 'Construct it
            BndPln = SupExtObjectId.ToPolyline(ArcLst)
        End If

        '###########################################################################################
        '                      Check for Reversed Polyline
        If Not BndPln Is Nothing Then
            ' The block reference's position becomes the polyline's start point whenever
            ' FuzzEquals finds the two apart.
            If SupExtPoint3d.IsValid(ObjPnt) Then
                If Not SupExtPoint3d.FuzzEquals(BndPln.StartPoint, ObjPnt, True) Then
                    SupExtPolyline.SetOrigin(BndPln, ObjPnt)
                End If
                ' ObjRot starts at Double.MinValue, so with no block reference this test fails and
                ' no direction check is made. Otherwise, if the angle from vertex 0 to vertex 1
                ' differs from the block's rotation by more than 1e-8, the polyline is reversed.
                If ObjRot > -1 Then
                    If Not GenDouble.FuzzEqual(AngleMath(BndPln.StartPoint, BndPln.GetPoint3dAt(1)), _
                        ObjRot, 0.00000001) Then SupExtPolyline.Reverse(BndPln)
                End If
            End If
            '###########################################################################################
            '                      Populate Structure
            RetGrp.AddVal = ""
            RetGrp.PlnObj = BndPln
            ' Area, centroid, clockwise flag and perimeter are all read after the origin shift and
            ' reversal, so they describe the final boundary.
            RetGrp.AreVal = BndPln.Area
            RetGrp.CenPnt = Centroid(SupExtEntity.Points(BndPln, -1), CentroidMethod.AlwaysInside)
            RetGrp.ClkWis = SupExtPoint3d.ClockWise(SupExtCurve.Points(BndPln))
            ' Replaces the polyline id stored earlier with the group's id.
            RetGrp.ObjOid = RetGrf.ObjectId
            RetGrp.ParNam = ParNam
            ' ParNum, AddVal, SitNam and TaxIdv are reset to zero or empty, because GetData has no
            ' source for them.
            RetGrp.ParNum = 0
            RetGrp.PerVal = BndPln.Length
            RetGrp.SitNam = ""
            RetGrp.TaxIdv = ""
            RetGrp.ValPar = True
        End If
        ' Extended data is fetched even when no boundary was found, through GetExtended's own
        ' dictionary lookup.
        If ExtDat Then RetGrp.ExtDat = GetExtended(ParNam)
        Return RetGrp
    End Function
    '
    Public Function Delete(ByVal ParNam As String, Optional ByVal DelObj As Boolean = False) As Boolean 'Remove Parcel
        '
        ' Delete       Removes an existing parcel group REF
        '
        '----------------------------------------------------------------------------------
        ' ARGIMENTS
        ' ParNam    .....Parcel name
        ' DelObj    .....True = Delete objects too
        '
        '----------------------------------------------------------------------------------

        Dim RetBol = False
        Dim ParGrp As DBDictionary
        Dim ParGpn = ParPre & ParNam
        Dim CurTrn = ActDbs.TransactionManager.TopTransaction
        ' Requires the caller's top transaction; the erasures only become final when that
        ' transaction commits.
        ParGrp = CType(CurTrn.GetObject(ActDbs.GroupDictionaryId, OpenMode.ForWrite), DBDictionary)

        If ParGrp.Contains(ParGpn) Then 'It exists
            Dim ParGrf As Group = CType(CurTrn.GetObject(ParGrp.Item(ParGpn), OpenMode.ForWrite), Group)
            ' With DelObj False, only the group is erased and its members remain in the drawing.
            If DelObj Then
                Dim ObjLst = New List(Of ObjectId)(ParGrf.GetAllEntityIds) 'Parcel object ids
                For Each ObjOid As ObjectId In ObjLst
                    ' The arguments ask for live objects only (openErased False) and force
                    ' entities on locked layers open (forceOpenOnLockedLayer True), so locked
                    ' members are erased too.
                    Dim CurEnt = CType(ObjOid.GetObject(OpenMode.ForWrite, False, True), Entity)
                    CurEnt.Erase()
                Next
            End If
            ' The members are erased first, while the group still lists them, and then the group
            ' itself.
            ParGrf.Erase()
            RetBol = True
        End If

        Return RetBol
    End Function
    '
    Public Function DescGet(ByVal ParNam As String) As String 'Get Parcel Description
        '
        ' DescGet       Gets a parcel group description
        '
        '----------------------------------------------------------------------------------
        ' ARGIMENTS
        ' ParNam    .....Parcel name
        ' RETURN
        ' Return NewDes    ....Returns the description of the group
        '----------------------------------------------------------------------------------

        DescGet = ""

        ' TransPush comes before any object is opened, and TransPop sits in Finally, so the pair
        ' stays matched even when the lookup throws.
        TransPush(ActEdt)
        Try
            Dim SubGrp As DBDictionary
            Dim ParGpn = ParPre & ParNam

            SubGrp = CType(ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite), DBDictionary)

            ' A missing parcel returns the empty string set above.
            If SubGrp.Contains(ParGpn) Then 'Exists
                Dim ParGrf As Group = SubGrp.Item(ParGpn).GetObject(OpenMode.ForWrite)
                DescGet = ParGrf.Description
            End If
        Finally
            TransPop(ActEdt)
        End Try
        Return DescGet

    End Function
    '
    Public Function DescPut(ByVal ParNam As String, ByVal NewDes As String) As Boolean
        '
        ' DescPut       Changes a parcel groups descriptor
        '
        '----------------------------------------------------------------------------------
        ' ARGIMENTS
        ' ParNam    .....Parcel name
        ' NewDes    ....New descriptor
        ' RETURN
        ' DescPut () ....True=Success
        '----------------------------------------------------------------------------------

        Dim RetBol = False


        Dim SubGrp As DBDictionary
        Dim ParGpn = ParPre & ParNam

        ' Unlike DescGet, no TransPush is done here, so the caller must have a transaction open,
        ' and the new description is saved with it.
        SubGrp = CType(ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite), DBDictionary)

        If SubGrp.Contains(ParGpn) Then 'Exists
            Dim ParGrf As Group = SubGrp.Item(ParGpn).GetObject(OpenMode.ForWrite)
            ParGrf.Description = NewDes
            RetBol = True
        End If

        Return RetBol

    End Function
    '
    Public Function Details() As List(Of ParcelInfo) 'Get Details of All Parcels
        Dim RetLst As New List(Of ParcelInfo)

        Return RetLst
    End Function
    '
    Public Function Dictionary() As Dictionary(Of String, ObjectId)
        '
        ' Dictionary   Builds a dictionary from name to id of all Parcels
        '
        '----------------------------------------------------------------------------------
        ' ARGIMENTS
        ' RETURN
        ' Dictionary(Of String, ObjectId)      ....Parcel group names and their ids
        '----------------------------------------------------------------------------------

        Dim RetDic As New Dictionary(Of String, ObjectId)

        '###########################################################################################
        '                      Create a List of All the Parcel Groups
        Dim SubGrp As DBDictionary
        Dim Dicid = ActDbs.GroupDictionaryId
        ' Reads through ObjectId.GetObject, so a top transaction must be open.
        SubGrp = CType(Dicid.GetObject(OpenMode.ForRead), DBDictionary)
        For Each Entr As DictionaryEntry In SubGrp
            Dim RetGrf As Group = Entr.Value.GetObject(OpenMode.ForRead)
            ' The name test is case-insensitive on the stored name. The keys keep the full name,
            ' for example DSPS_12 rather than 12, unlike List.
            If RetGrf.Name.ToUpper.StartsWith(ParPre) Then
                RetDic.Add(RetGrf.Name, Entr.Value)
            End If
        Next

        Return RetDic
    End Function
    '
    Public Function GetExtended(ByVal ParNam As String) As Dictionary(Of String, String)
        '
        ' GetExtended     Returns the extended data that belongs to a parcel
        '
        '----------------------------------------------------------------------------------
        ' ARGIMENTS
        ' ParNam     ....Parcel Name
        ' RETURN
        ' PntAss    ....A Dictionary containing Parcel Data
        '----------------------------------------------------------------------------------

        Dim PntAss As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim RetGrf As Group

        ' Without the registered application name no parcel can carry this xdata, so the result is
        ' an empty dictionary.
        Dim Regok = HasAppId(ActDbs, DatAid)

        If Regok Then
            Dim ParGpn = ParPre & ParNam
            Dim SubGrp As DBDictionary = CType(ActDbs.GroupDictionaryId.GetObject(OpenMode.ForRead), DBDictionary)
            If SubGrp.Contains(ParGpn) Then 'Exists
                RetGrf = SubGrp.Item(ParGpn).GetObject(OpenMode.ForRead)
                If RetGrf.GetXDataForApplication(DatAid) IsNot Nothing Then

                    Dim DatStt As Array
                    Dim DatCnt As Integer
                    Dim DatStr As String
                    Dim DatPar As List(Of String)
                    ' Layout written by SetExtended: element 0 is the 1001 application name,
                    ' element 1 is the 1070 entry count, and elements 2 to count+1 each hold one
                    ' key¦value string. For two pairs the array has four elements, and the loop
                    ' reads indexes 2 and 3.
                    DatStt = RetGrf.GetXDataForApplication(DatAid).AsArray
                    DatCnt = DirectCast(DatStt(1), TypedValue).Value
                    For Cnt As Integer = 1 To DatCnt
                        DatStr = DirectCast(DatStt(1 + Cnt), TypedValue).Value.ToString
                        ' Split breaks at every ¦ and only the first two pieces are used. A value
                        ' that itself contains ¦ therefore comes back cut at that character, and a
                        ' string with no ¦ makes DatPar(1) throw.
                        DatPar = New List(Of String)(DatStr.Split(CType("¦", Char)))
                        ' The dictionary ignores case, so two stored keys that differ only in case
                        ' make Add throw.
                        PntAss.Add(DatPar(0), DatPar(1))
                    Next

                End If
            End If
        End If

        ' An empty dictionary means there was no application name, no such parcel, or no xdata on
        ' the group.
        Return PntAss

    End Function
    '
    Public Sub SetExtended(ByVal ParNam As String, ByVal ParDic As Dictionary(Of String, String), _
                           Optional ByVal FldLst As List(Of GenDataTable.DataField) = Nothing)
        Dim ParGpn = ParPre & ParNam
        ' No transaction is started here; the group is opened through the caller's top
        ' transaction, and a missing parcel makes the call do nothing.
        Dim SubGrp As DBDictionary = CType(ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite), DBDictionary)
        If SubGrp.Contains(ParGpn) Then 'Exists
            ' The application name is registered before the xdata is set, because xdata naming an
            ' unregistered application is rejected.
            RegAppAdd(ActDbs, DatAid)
            Dim RetGrf As Group = SubGrp.Item(ParGpn).GetObject(OpenMode.ForWrite)
            Using RetBuf As New ResultBuffer
                RetBuf.Add(New TypedValue(1001, DatAid))
                ' CShort caps the count: more than 32767 pairs throws an OverflowException before
                ' anything is written.
                RetBuf.Add(New TypedValue(1070, CShort(ParDic.Count)))
                For Each KeyPar As KeyValuePair(Of String, String) In ParDic
                    ' Example: key Zone with value R1 is stored as Zone¦R1, which GetExtended
                    ' splits back into its two parts.
                    Dim DatStr = KeyPar.Key & "¦" & KeyPar.Value
                    RetBuf.Add(New TypedValue(1000, DatStr))
                Next
                ' Assigning XData replaces the group's xdata for this application with the whole
                ' dictionary, so keys not in ParDic are dropped rather than merged.
                RetGrf.XData = RetBuf
            End Using

        End If
    End Sub
    '
    Public Sub HighLight(ByVal ParNam As String, ByVal ShoLit As Boolean)

        Dim ParGrp As DBDictionary
        Dim ParGpn = ParPre & ParNam
        Dim CurTrn = ActDbs.TransactionManager.TopTransaction
        ' Requires the caller's top transaction; a missing parcel is ignored without error.
        ParGrp = CType(CurTrn.GetObject(ActDbs.GroupDictionaryId, OpenMode.ForWrite), DBDictionary)

        If ParGrp.Contains(ParGpn) Then 'It exists
            Dim ParGrf As Group = CType(CurTrn.GetObject(ParGrp.Item(ParGpn), OpenMode.ForWrite), Group)
            Dim ObjLst = New List(Of ObjectId)(ParGrf.GetAllEntityIds) 'Parcel object ids
            For Each ObjOid As ObjectId In ObjLst
                ' Highlighting changes only the display, so read access to each member is enough.
                Dim CurEnt = CType(ObjOid.GetObject(OpenMode.ForRead), Entity)
                If ShoLit Then
                    CurEnt.Highlight()
                Else
                    CurEnt.Unhighlight()
                End If
            Next
        End If

    End Sub
    '
    Public Function Extents(ByVal ParNam As String) As Extents3d

        Dim RetExt As New Extents3d
        Dim HasExt = False
        Dim ParGrp As DBDictionary
        Dim ParGpn = ParPre & ParNam
        Dim CurTrn = ActDbs.TransactionManager.TopTransaction
        ParGrp = CType(CurTrn.GetObject(ActDbs.GroupDictionaryId, OpenMode.ForWrite), DBDictionary)

        If ParGrp.Contains(ParGpn) Then 'It exists
            Dim ParGrf As Group = CType(CurTrn.GetObject(ParGrp.Item(ParGpn), OpenMode.ForWrite), Group)
            Dim ObjLst = New List(Of ObjectId)(ParGrf.GetAllEntityIds) 'Parcel object ids
            For Each ObjOid As ObjectId In ObjLst
                Dim CurEnt = CType(ObjOid.GetObject(OpenMode.ForRead), Entity)
                ' The first member's extents seed RetExt and later ones widen it. With no such
                ' parcel, or an empty group, the default Extents3d is returned.
                If HasExt Then
                    RetExt.AddExtents(CurEnt.GeometricExtents)
                Else
                    RetExt = CurEnt.GeometricExtents
                    HasExt = True
                End If
            Next
        End If

        Return RetExt
    End Function
    '
    Public Function List() As List(Of String)
        '
        ' List()     Returns the parcel list
        '
        '----------------------------------------------------------------------------------
        ' ARGIMENTS
        ' RETURN
        ' List(Of string)      ....List of Parcels
        '----------------------------------------------------------------------------------

        Dim RetStr As New List(Of String)

        '###########################################################################################
        '                      Create a List of All the Parcel Groups
        Dim SubGrp As DBDictionary
        Dim CurTrn = ActDbs.TransactionManager.TopTransaction
        Dim Dicid = ActDbs.GroupDictionaryId
        SubGrp = CType(Dicid.GetObject(OpenMode.ForRead), DBDictionary)
        For Each Entr As DictionaryEntry In SubGrp
            ' Each group is opened through the top transaction, which must already exist.
            Dim RetGrf As Group = CType(CurTrn.GetObject( _
               Entr.Value, OpenMode.ForRead), Group)
            If RetGrf.Name.ToUpper.StartsWith(ParPre) Then
                ' Substring(5) removes the five-character DSPS_ prefix, so DSPS_12 is listed as
                ' 12.
                RetStr.Add(RetGrf.Name.Substring(5))
            End If
        Next

        SortNumericAlpha(RetStr)
        Return RetStr

    End Function
    '
    Public Function ObjectAdd(ByVal ParNam As String, ByVal AddOid As ObjectId) As Boolean
        ' ObjectAdd       Adds an Object (Curve?) to the Parcel Group
        '
        '----------------------------------------------------------------------------------
        ' ARGIMENTS
        ' ParNam    .....Parcel name
        ' AddOid    .....Object Id to add
        ' RETURN
        ' Boolean   .....True = parcel exists
        '----------------------------------------------------------------------------------

        Dim RetBol = False
        Dim ParGrp As DBDictionary
        Dim ParGpn = ParPre & ParNam
        Dim CurTrn = ActDbs.TransactionManager.TopTransaction
        ParGrp = CType(CurTrn.GetObject(ActDbs.GroupDictionaryId, OpenMode.ForWrite), DBDictionary)

        If ParGrp.Contains(ParGpn) Then 'Exists
            Dim ParGrf As Group = CType(CurTrn.GetObject(ParGrp.Item(ParGpn), OpenMode.ForWrite), Group)
            Dim ObjLst = New List(Of ObjectId)(ParGrf.GetAllEntityIds) 'Parcel object ids
            ' An id already in the group is not appended again. The result is still True, because
            ' it reports that the parcel exists, not that anything changed.
            If Not ObjLst.Contains(AddOid) Then
                Dim ObjIdc As New ObjectIdCollection
                ObjIdc.Add(AddOid)
                ParGrf.Append(ObjIdc)
            End If
            RetBol = True
        End If

        Return RetBol
    End Function
    '
    Public Function ObjectList(ByVal ParNam As String) As List(Of String)
        '
        ' ObjectList     Returns a List of Objects belonging to a Parcel
        '
        '----------------------------------------------------------------------------------
        ' ARGIMENTS
        ' ParNam    .....Parcel name
        '
        '
        '----------------------------------------------------------------------------------

        Dim RetLst As New List(Of String)
        Dim ParGrp As DBDictionary
        Dim ParGpn = ParPre & ParNam
        Dim CurTrn = ActDbs.TransactionManager.TopTransaction
        ParGrp = CType(CurTrn.GetObject(ActDbs.GroupDictionaryId, OpenMode.ForWrite), DBDictionary)

        If ParGrp.Contains(ParGpn) Then 'It exists
            Dim ParGrf As Group = CType(CurTrn.GetObject(ParGrp.Item(ParGpn), OpenMode.ForWrite), Group)
            Dim ObjLst = New List(Of ObjectId)(ParGrf.GetAllEntityIds) 'Parcel object ids
            For Each ObjOid As ObjectId In ObjLst
                Dim CurEnt = CType(ObjOid.GetObject(OpenMode.ForRead), Entity)
                ' Block references are listed by block name and every other member by its .NET
                ' type name, such as Polyline or Arc. There is one entry per member, so repeated
                ' names can occur.
                Select Case CurEnt.GetType.Name
                    Case "BlockReference"
                        Dim BlkRef As BlockReference = CType(CurEnt, BlockReference)
                        RetLst.Add(BlkRef.Name)
                    Case Else
                        RetLst.Add(CurEnt.GetType.Name)
                End Select
            Next
        End If

        ' A missing parcel gives an empty list.
        Return RetLst
    End Function
    '
    Public Function ObjectRemove(ByVal ParNam As String, ByVal AddOid As ObjectId) As Boolean
        '
        ' ObjectRemove       Removes an Object (Curve?) from the Parcel Group
        '
        '----------------------------------------------------------------------------------
        ' ARGIMENTS
        ' ParNam    .....Parcel name
        ' AddOid    .....Object Id to remove
        ' RETURN
        ' Boolean   .....True = parcel exists
        '----------------------------------------------------------------------------------

        Dim RetBol = False
        Dim ParGrp As DBDictionary
        Dim ParGpn = ParPre & ParNam
        Dim CurTrn = ActDbs.TransactionManager.TopTransaction
        ParGrp = CType(CurTrn.GetObject(ActDbs.GroupDictionaryId, OpenMode.ForWrite), DBDictionary)

        If ParGrp.Contains(ParGpn) Then 'Exists
            Dim ParGrf As Group = CType(CurTrn.GetObject(ParGrp.Item(ParGpn), OpenMode.ForWrite), Group)
            Dim ObjLst = New List(Of ObjectId)(ParGrf.GetAllEntityIds) 'Parcel object ids
            ' An id that is not a member is skipped; True still means only that the parcel exists.
            If ObjLst.Contains(AddOid) Then
                Dim ObjIdc As New ObjectIdCollection
                ObjIdc.Add(AddOid)
                ParGrf.Remove(ObjIdc)
            End If
            RetBol = True
        End If

        Return RetBol
    End Function
    '
    Public Function Rename(ByVal OldNam As String, ByVal NewNam As String) As Boolean
        '
        ' Rename       Renames an existing parcel group REF
        '
        '----------------------------------------------------------------------------------
        ' ARGIMENTS
        ' OldNam    .....Parcel old name
        ' NewNam    ....Parcel new name
        ' RETURN
        ' bol ()    ....True = success
        '----------------------------------------------------------------------------------
        '
        Dim RetBol = False
        Dim ParGrp As DBDictionary
        Dim OldGpn = ParPre & OldNam
        Dim NewGpn = ParPre & NewNam
        ' GetObject on this transaction follows, so one must be open.
        Dim CurTrn = ActDbs.TransactionManager.TopTransaction

        ParGrp = CType(ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite), DBDictionary)

        ' Both names are checked so that a rename never overwrites another parcel. False means the
        ' old name is missing or the new one is already in use.
        If ParGrp.Contains(OldGpn) AndAlso Not ParGrp.Contains(NewGpn) Then 'It exists
            Dim ParGrf As Group = CType(CurTrn.GetObject(ParGrp.Item(OldGpn), OpenMode.ForWrite), Group)
            ' The new name keeps the DSPS_ prefix, so the renamed parcel is still found by List,
            ' Dictionary and the name-based methods.
            ParGrf.Name = NewGpn
            RetBol = True
        End If

        Return RetBol
    End Function
#End Region

#Region "One Parcel"

    'Functions -----------------------------------------------------------------
    Public Function GetObjectId(ByVal ParNam As String) As ObjectId 'Parcel
        Return ObjectId.Null
    End Function
#End Region

End Module
