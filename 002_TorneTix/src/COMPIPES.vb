Imports System
Imports AcAp = Autodesk.AutoCAD.ApplicationServices
Imports AcEd = Autodesk.AutoCAD.EditorInput
Imports AcDb = Autodesk.AutoCAD.DatabaseServices
Imports AcGeo = Autodesk.AutoCAD.Geometry
Imports AcSm = Autodesk.AutoCAD.Colors
Imports AcWnd = Autodesk.AutoCAD.Windows
Imports DotNetSupp
Friend Module ComPipes
    Const NetPre As String = "DSPN_" 'Network prefix for groups
    Const Str2Ds As String = "PS2" 'Structures 2D Xdata Key
    Const Pip2Ds As String = "PP2" 'Pipes 2D Xdata Key
    Const Str3Ds As String = "PS3" 'Structures 3D Xdata Key
    Const Pip3Ds As String = "PP3" 'Pipes 3D Xdata Key
    Const PipThrSig As String = "DSMW_PIPE3D" 'Pipe Three-D Signature
    'Adds a new pipe and/or structure network

    Public Function NetworkAdd(NetNam As String) As AcDb.ObjectId
        Dim NetObj As AcDb.Group
        ' New groups get the NetPre prefix, which is what NetworkDictionary filters on.
        If Not GroupList().Contains(NetNam) Then NetObj = SupExtGroup.GroupAdd(NetPre & NetNam, "Added " & Now.ToString) Else NetObj = GroupByName(NetNam)
        Return NetObj.ObjectId
    End Function


    'Creates a Group of explicit and extended structures and pipes
    ''' <summary> </summary> <history> </history>
    Public Function NetworkCreate(NetNam As String, StrDic As Dictionary(Of String, NetStructure), PipDic As Dictionary(Of String, NetPipe),
                                  StrSty As AcDb.ObjectId, PipSty As AcDb.ObjectId) As AcDb.ObjectId

        Dim NetOid As AcDb.ObjectId = NetworkAdd(NetNam)
        ' With pipes but no structures, each distinct 2D endpoint is collected with the elevation
        ' of every pipe end that meets there. For example, pipes meeting at (10,5), one ending at
        ' 100.0 and one starting at 99.5, give (10,5) → {100.0, 99.5}.
        If StrDic.Count = 0 And PipDic.Count > 0 Then
            Dim HshPnt As New Dictionary(Of AcGeo.Point2d, List(Of Double))
            For Each kvp As KeyValuePair(Of String, NetPipe) In PipDic
                Dim PipObj As NetPipe = kvp.Value
                If Not HshPnt.ContainsKey(PipObj.BegPnt) Then
                    HshPnt.Add(PipObj.BegPnt, New List(Of Double)({PipObj.BegElv}))
                Else
                    HshPnt(PipObj.BegPnt).Add(PipObj.BegElv)
                End If
                If Not HshPnt.ContainsKey(PipObj.EndPnt) Then
                    HshPnt.Add(PipObj.EndPnt, New List(Of Double)({PipObj.EndElv}))
                Else
                    HshPnt(PipObj.EndPnt).Add(PipObj.EndElv)
                End If
            Next
            Dim StrOid As AcDb.ObjectId = StructureNull()
            Dim PntNrm As Integer
            For Each kvp As KeyValuePair(Of AcGeo.Point2d, List(Of Double)) In HshPnt
            Next
            PntNrm = 0
        End If

        Dim LayOid As AcDb.ObjectId = LayerAdd(ActDbs, NetNam, -1)
        Dim StrNam_StrOid As New Dictionary(Of String, AcDb.ObjectId) 'to collect all structure names and ids
        Dim PipNam_PipOid As New Dictionary(Of String, AcDb.ObjectId) 'to collect all pipe names and ids
        ' Structures are added before pipes so that every structure id is in StrNam_StrOid when
        ' the pipes look up their end structures.
        For Each kvp As KeyValuePair(Of String, NetStructure) In StrDic
            Dim StrObj As NetStructure = kvp.Value
            Dim StrOid As AcDb.ObjectId = StructureAdd2D(NetOid, StrObj, StrSty)
            Dim StrEnt As AcDb.Entity = StrOid.GetObject(AcDb.OpenMode.ForWrite)
            StrEnt.LayerId = LayOid
            StrObj.StrOid = StrEnt.ObjectId
            ' Structure names must be unique; a repeated StrNam throws on Add.
            StrNam_StrOid.Add(StrObj.StrNam, StrEnt.ObjectId)
        Next
        For Each kvp As KeyValuePair(Of String, NetPipe) In PipDic
            Dim PipObj As NetPipe = kvp.Value
            If DotNetSupp.GenStrings.IsValid(PipObj.BegStr) Then
                ' A pipe naming a structure that is not in StrDic throws KeyNotFoundException. An
                ' invalid or empty name leaves the pipe's id unchanged.
                PipObj.BegOid = StrNam_StrOid.Item(PipObj.BegStr)
            End If
            If DotNetSupp.GenStrings.IsValid(PipObj.EndStr) Then
                PipObj.EndOid = StrNam_StrOid.Item(PipObj.EndStr)
            End If
            Dim PipOid As AcDb.ObjectId = PipeAdd2D(NetOid, PipObj, PipSty)
            If PipOid.IsValid Then
                Dim PipEnt As AcDb.Entity = PipOid.GetObject(AcDb.OpenMode.ForWrite)
                PipEnt.LayerId = LayOid
                PipObj.PipOid = PipEnt.ObjectId
                ' Pipe names must be unique; a repeated PipNam throws on Add.
                PipNam_PipOid.Add(PipObj.PipNam, PipEnt.ObjectId)
            End If
        Next
        ' MoveToTop is called with the structure ids only when both structures and pipes were
        ' added.
        If StrNam_StrOid.Count > 0 AndAlso PipNam_PipOid.Count > 0 Then MoveToTop(ActSpc, SupExtDictionary.ToList(StrNam_StrOid))
        Return NetOid
    End Function
    'Returns a dictionary of network names and a network group object's ObjectId from a drawing
    
    Public Function NetworkDictionary() As Dictionary(Of String, AcDb.ObjectId)
        Dim NetDic As New Dictionary(Of String, AcDb.ObjectId)
        Dim GrpDic As AcDb.DBDictionary = ActDbs.GroupDictionaryId.GetObject(AcDb.OpenMode.ForRead)
        For Each dicent As DictionaryEntry In GrpDic
            Dim NetObj As AcDb.Group = dicent.Value.GetObject(AcDb.OpenMode.ForRead)
            ' The prefix match ignores case. Group names are unique in the group dictionary, so
            ' Add cannot collide.
            If NetObj.Name.ToUpper.StartsWith(NetPre) Then
                NetDic.Add(NetObj.Name, dicent.Value)
            End If
        Next
        Return NetDic
    End Function
    'Returns the extent of a network group in World Coordinates
    
    Public Function NetworkExtents(NetOid As AcDb.ObjectId) As AcDb.Extents3d
        ' An empty group returns a default Extents3d; otherwise the first entity's extents start
        ' the total and each later one grows it.
        Dim NetExt As New AcDb.Extents3d
        Dim NetObj As AcDb.Group = NetOid.GetObject(AcDb.OpenMode.ForRead)
        Dim NetLst As New List(Of AcDb.ObjectId)(NetObj.GetAllEntityIds)
        For Each EntOid As AcDb.ObjectId In NetLst
            Dim EntObj As AcDb.Entity = EntOid.GetObject(AcDb.OpenMode.ForRead)
            If EntOid = NetLst(0) Then NetExt = EntObj.GeometricExtents Else NetExt.AddExtents(EntObj.GeometricExtents)
        Next
        Return NetExt
    End Function
    'Returns a dictionary of style ObjectIds
    
    Public Function NetworkStyles(ParOpt As Integer) As Dictionary(Of String, AcDb.ObjectId)
        Dim StyDic As New Dictionary(Of String, AcDb.ObjectId)
        Return StyDic
    End Function
    'Adds 2D Pipe graphics and Xdata to a structure network group and returns a mline ObjectId
    ''' <summary> Adds a nextwork pipe object as an Mline and links it to its network and structures. </summary> <history> </history>
    Public Function PipeAdd2D(NetOid As AcDb.ObjectId, PipDat As NetPipe, StyOid As AcDb.ObjectId) As AcDb.ObjectId
        'Adds Xdata to connect the pipe to the network and structures
        'Adds an mline style to the mlinestyle dictionary
        Dim MslNam As String = "DSMW_PIPELINE" 'Mline style name for all network pipes
        ' One mline style is created per drawing and shared by every pipe. StyOid is always
        ' replaced with it, whatever the caller passed.
        Dim MslMgr As AcDb.DBDictionary = ActTrn.GetObject(ActDbs.MLStyleDictionaryId, AcDb.OpenMode.ForRead)
        Dim ModSpc As AcDb.BlockTableRecord = ModelSpace(ActDbs, AcDb.OpenMode.ForWrite)
        If Not MslMgr.Contains(MslNam) Then 'Create a new mline style if it does not exist
            MslMgr.UpgradeOpen()
            Dim CenTyp As AcDb.MlineStyle = New AcDb.MlineStyle
            CenTyp.Name = MslNam
            CenTyp.Description = "Added " & Now
            CenTyp.EndAngle = 1.570795
            CenTyp.StartAngle = 1.570795
            CenTyp.StartInnerArcs = False
            CenTyp.EndInnerArcs = False
            CenTyp.StartSquareCap = True
            CenTyp.EndSquareCap = True
            CenTyp.StartRoundCap = False
            CenTyp.EndRoundCap = False
            CenTyp.Filled = False
            MslMgr.SetAt(MslNam, CenTyp)
            ' The style is added to the dictionary and the transaction before its elements are
            ' added.
            ActTrn.AddNewlyCreatedDBObject(CenTyp, True)
            Dim CenLtNam As AcDb.ObjectId = AcDb.SymbolUtilityServices.GetLinetypeContinuousId(ActDbs)
            ' Offsets of +1 and -1 are multiplied by the mline Scale (PipSiz). For example, PipSiz
            ' 0.5 gives two lines at ±0.5, which are 1.0 apart.
            Dim MseCen1 As AcDb.MlineStyleElement = New AcDb.MlineStyleElement(1, ByLayerColor, CenLtNam)
            CenTyp.Elements.Add(MseCen1, True)
            Dim MseCen2 As AcDb.MlineStyleElement = New AcDb.MlineStyleElement(-1, ByLayerColor, CenLtNam)
            CenTyp.Elements.Add(MseCen2, True)
            StyOid = CenTyp.ObjectId
        Else
            StyOid = MslMgr.Item(MslNam)
        End If
        'Adds pipe graphics
        Dim PipoMl As New AcDb.Mline
        PipoMl.SetDatabaseDefaults()
        PipoMl.Style = StyOid
        PipoMl.Scale = PipDat.PipSiz
        PipoMl.Normal = AcGeo.Vector3d.ZAxis
        ' Zero justification centres the two lines on the segment from BegPnt to EndPnt.
        PipoMl.Justification = AcDb.MlineJustification.Zero
        PipoMl.AppendSegment(SupExtPoint2d.To3D(PipDat.BegPnt))
        PipoMl.AppendSegment(SupExtPoint2d.To3D(PipDat.EndPnt))
        PipoMl.IsClosed = False
        ModSpc.AppendEntity(PipoMl)
        ActTrn.AddNewlyCreatedDBObject(PipoMl, True)
        'Adds Group Xdata
        RegAppAdd(ActDbs, "DSMW_UPDATE")
        Dim XdaSet As New AcDb.ResultBuffer
        With XdaSet
            .Add(New AcDb.TypedValue(AcDb.DxfCode.ExtendedDataRegAppName, "DSMW_UPDATE"))
            .Add(New AcDb.TypedValue(AcDb.DxfCode.ExtendedDataAsciiString, Pip2Ds))
            ' Begin and end handles must stay at xdata positions 2 and 3 for PipeGetInfo. A pipe
            ' with no structure name keeps the BegOid or EndOid it already had.
            .Add(New AcDb.TypedValue(AcDb.DxfCode.ExtendedDataHandle, PipDat.BegOid.Handle))
            .Add(New AcDb.TypedValue(AcDb.DxfCode.ExtendedDataHandle, PipDat.EndOid.Handle))
        End With
        PipoMl.XData = XdaSet
        'Adds Extended Data
        Dim ExtDat As New Dictionary(Of String, String)
        ExtDat.Add("NAME", PipDat.PipNam)
        ExtDat.Add("DESC", PipDat.PipDes)
        ExtDat.Add("BEGELV", PipDat.BegElv)
        ExtDat.Add("ENDELV", PipDat.EndElv)
        ExtDat.Add("PIPMAT", PipDat.PipMat)
        ExtDat.Add("PIPTHK", PipDat.PipThk)
        ExtDat.Add("TYPNAM", PipDat.TypNam)
        SupExtEntity.SetExtended(PipoMl, ExtDat, "DSMW_XDATA")
        'Adds pipe to the network group
        Dim NetGrp As AcDb.Group = NetOid.GetObject(AcDb.OpenMode.ForWrite)
        NetGrp.Append(PipoMl.ObjectId)
        'Returns the pipe object id
        Return PipoMl.ObjectId
    End Function
    'Adds 3D Pipe graphics used for viewing with 3D tools
    ''' <summary> Creates a pipe object, sets its extended data and adds it to the database. </summary> <history> </history>
    Public Function PipeAdd3D(PipObj As NetPipe, DrwMod As Draw3dMode) As AcDb.ObjectId
        Dim PipEnt As AcDb.Entity = Nothing
        Dim PipOid As AcDb.ObjectId
        ' Only Cylinder pipes produce geometry. Other types, or another draw mode, return
        ' ObjectId.Null.
        If PipObj.TypNam = "Cylinder" Then
            Dim BegPnt As AcGeo.Point3d = SupExtPoint2d.To3D(PipObj.BegPnt, PipObj.BegElv)
            Dim EndPnt As AcGeo.Point3d = SupExtPoint2d.To3D(PipObj.EndPnt, PipObj.EndElv)
            Dim PipCir As New AcDb.Circle
            PipCir.Center = BegPnt
            PipCir.Radius = PipObj.PipSiz
            ' The normal runs along the pipe axis, so the circle lies in the pipe's cross-section
            ' at the begin point.
            PipCir.Normal = BegPnt.GetVectorTo(EndPnt)

            If DrwMod = Draw3dMode.UseSol Then
                Dim PipCrv As New AcDb.DBObjectCollection
                PipCrv.Add(PipCir)
                ' Only the first region is extruded. The region collection is disposed when the
                ' block ends and is never added to the database.
                Using PipRgn As AcDb.DBObjectCollection = AcDb.Region.CreateFromCurves(PipCrv)
                    Dim PipHcl As New AcDb.Solid3d
                    ' The extrusion runs along the region normal for the pipe length. For example,
                    ' from (0,0,10) to (3,4,10) it extrudes 5.
                    PipHcl.Extrude(PipRgn(0), SupExtMath.Distance(BegPnt, EndPnt, True), 0.0)
                    ActSpc.AppendEntity(PipHcl)
                    ActTrn.AddNewlyCreatedDBObject(PipHcl, True)
                    PipEnt = PipHcl
                End Using
            ElseIf DrwMod = Draw3dMode.UseThk Then
                ' Thickness extends the circle along its normal, which here is the pipe axis.
                PipCir.Thickness = SupExtMath.Distance(BegPnt, EndPnt, True)
                ActSpc.AppendEntity(PipCir)
                ActTrn.AddNewlyCreatedDBObject(PipCir, True)
                ' The circle is raised by PipSiz − PipThk. For example, PipSiz 0.5 and PipThk 0.1
                ' raise it by 0.4.
                Dim PipDsp As New AcGeo.Vector3d(0, 0, PipObj.PipSiz - PipObj.PipThk)
                PipCir.TransformBy(AcGeo.Matrix3d.Displacement(PipDsp))
                PipEnt = PipCir
            End If

            ' The app name must be registered before xdata naming it is assigned.
            RegAppAdd(ActDbs, PipThrSig)
            Dim PipXdt As New AcDb.ResultBuffer
            PipXdt.Add(New AcDb.TypedValue(AcDb.DxfCode.ExtendedDataRegAppName, PipThrSig))
            PipXdt.Add(New AcDb.TypedValue(AcDb.DxfCode.ExtendedDataAsciiString, Pip3Ds))
            ' The 2D mline handle sits at xdata position 2, which Remove3D reads to find 3D views
            ' of a given pipe.
            PipXdt.Add(New AcDb.TypedValue(AcDb.DxfCode.ExtendedDataHandle, PipObj.PipOid.Handle))
            If Not PipEnt Is Nothing Then PipEnt.XData = PipXdt
        End If
        If Not PipEnt Is Nothing Then PipOid = PipEnt.ObjectId
        Return PipOid
    End Function
    'Returns a NetPipe structure from a pipe (Mline) object
    ''' <summary> Retrieves pipe information into a PipeUtilities.NetPipe structure from an Mline object. </summary> <history> </history>
    Public Function PipeGetInfo(MleObj As AcDb.Mline) As NetPipe
        'Obtains the first element from an xdata set
        Dim PipObj As New NetPipe
        ' The xdata written by PipeAdd2D is laid out as [0] app name, [1] key, [2] begin structure
        ' handle, [3] end structure handle, and the indexes below rely on that order.
        Dim XtdByt As Array = MleObj.GetXDataForApplication("DSMW_UPDATE").AsArray
        Dim KeyStr As String = CType(XtdByt(1), AcDb.TypedValue).Value
        ' Only mlines keyed as 2D pipes are read; any other key returns a NetPipe left at its
        ' defaults.
        If KeyStr = Pip2Ds Then
            PipObj.PipOid = MleObj.ObjectId
            'Gets Information from the D2 Mline
            PipObj.BegPnt = SupExtPoint3d.To2D(MleObj.VertexAt(0))
            PipObj.EndPnt = SupExtPoint3d.To2D(MleObj.VertexAt(1))
            PipObj.BegOid = SupExtObjectId.ObjMix2Oid(CType(XtdByt(2), AcDb.TypedValue).Value.ToString)
            PipObj.EndOid = SupExtObjectId.ObjMix2Oid(CType(XtdByt(3), AcDb.TypedValue).Value.ToString)
            ' A null end handle (a pipe with no structure there) leaves that structure name empty.
            ' Other end handles are expected to lead to structure block references, since they
            ' are opened and read as inserts.
            Dim StrBlk As AcDb.BlockReference
            Dim StrAtt As Dictionary(Of String, String)
            If Not PipObj.BegOid.IsNull Then
                StrBlk = PipObj.BegOid.GetObject(AcDb.OpenMode.ForRead)
                StrAtt = SupExtBlockRef.GetAttributes(StrBlk)
                If StrAtt.ContainsKey("NAME") Then PipObj.BegStr = StrAtt("NAME")
            End If
            If Not PipObj.EndOid.IsNull Then
                StrBlk = PipObj.EndOid.GetObject(AcDb.OpenMode.ForRead)
                StrAtt = SupExtBlockRef.GetAttributes(StrBlk)
                If StrAtt.ContainsKey("NAME") Then PipObj.EndStr = StrAtt("NAME")
            End If
            'Obtains pipe extended data
            Dim ExtDat As Dictionary(Of String, String) = SupExtEntity.GetExtended(MleObj, "DSMW_XDATA")
            If ExtDat.ContainsKey("NAME") Then PipObj.PipNam = ExtDat("NAME")
            If ExtDat.ContainsKey("DESC") Then PipObj.PipDes = ExtDat("DESC")
            ' Elevations and thickness are stored as text and converted back here, so they
            ' round-trip through current-culture number formatting.
            If ExtDat.ContainsKey("BEGELV") Then PipObj.BegElv = ExtDat("BEGELV")
            If ExtDat.ContainsKey("ENDELV") Then PipObj.EndElv = ExtDat("ENDELV")
            If ExtDat.ContainsKey("PIPMAT") Then PipObj.PipMat = ExtDat("PIPMAT")
            If ExtDat.ContainsKey("PIPTHK") Then PipObj.PipThk = ExtDat("PIPTHK")
            If ExtDat.ContainsKey("TYPNAM") Then PipObj.TypNam = ExtDat("TYPNAM")
            ' PipeAdd2D stored PipSiz as the mline scale, so the size is read back from Scale, and
            ' only for Cylinder pipes.
            If PipObj.TypNam = "Cylinder" Then PipObj.PipSiz = MleObj.Scale
        End If
        Return PipObj
    End Function
    'Returns a list of pipe objects
    Public Function PipesSelect(CurEdt As AcEd.Editor) As List(Of AcDb.ObjectId)
        Dim SelSet As New List(Of AcDb.ObjectId)()
        Dim oSelFils As New List(Of AcDb.TypedValue)()
        ' The plug-in's pipes are mlines carrying DSMW_UPDATE xdata keyed as 2D pipes.
        oSelFils.Add(New AcDb.TypedValue(0, "MLINE"))
        oSelFils.Add(New AcDb.TypedValue(1001, "DSMW_UPDATE"))
        Dim oSelFilt As New AcEd.SelectionFilter(oSelFils.ToArray)
        Dim oSelRes As AcEd.PromptSelectionResult = ActEdt.GetSelection(oSelFilt)
        If oSelRes.Status = AcEd.PromptStatus.OK Then
            Using Trn As AcDb.Transaction = ActDbs.TransactionManager.StartTransaction
                For Each ObjId As AcDb.ObjectId In oSelRes.Value.GetObjectIds
                    Dim DbObj As AcDb.Entity = ObjId.GetObject(AcDb.OpenMode.ForRead)
                    If UpdateKey(DbObj) = Pip2Ds Then SelSet.Add(ObjId)
                Next
                Trn.Commit()
            End Using
        End If
        Return SelSet
    End Function
    'Returns the key of an object's DSMW_UPDATE xdata
    Private Function UpdateKey(DbObj As AcDb.Entity) As String
        Dim XtdBuf As AcDb.ResultBuffer = DbObj.GetXDataForApplication("DSMW_UPDATE")
        If XtdBuf Is Nothing OrElse XtdBuf.AsArray.Length < 2 Then Return ""
        Return CStr(XtdBuf.AsArray(1).Value)
    End Function
    'Adds 2D Structure graphics and Xdata to a structure network group
    ''' <summary> Adds a structure circle, a block reference to it and attaches extended data. </summary> <history> </history>
    Public Function StructureAdd2D(NetOid As AcDb.ObjectId, StrDat As NetStructure, StyOid As AcDb.ObjectId) As AcDb.ObjectId
        Dim BlkNam As String = "StructRound"
        Dim StrBlkRec As AcDb.BlockTableRecord = Nothing
        ' The structure block is defined once per drawing and reused for every structure.
        If Not BlockList(ActDbs, False, False).Contains(BlkNam) Then 'Add the structure symbol if it does not exist
            WipeoutFrames(ActEdt, False)
            Dim StrSymOid As AcDb.ObjectId = BlockAdd(ActDbs, BlkNam)
            StrBlkRec = StrSymOid.GetObject(AcDb.OpenMode.ForWrite)
            Dim StrGra As New List(Of String)
            StrGra.Add("WO,CI,1.0,10.0")
            StrGra.Add("LC,0,0.0,0.0,0.50")
            StrGra.Add("LC,0,0.0,0.0,1.00")
            StrGra.Add("TA,0,2.0,-0.5,NAME,1.0,BL")
            SupExtBlockRec.AddStrings(StrBlkRec, StrGra)
        Else
            StrBlkRec = BlockRecByName(ActDbs, BlkNam, AcDb.OpenMode.ForRead)
        End If

        Dim ModSpc As AcDb.BlockTableRecord = ModelSpace(ActDbs, AcDb.OpenMode.ForWrite)
        Dim AttDic As New Dictionary(Of String, String)
        AttDic.Add("NAME", StrDat.StrNam)
        ' The insert scale is StrDia, which StructureGetInfo reads back from ScaleFactors.X.
        Dim StrBlkRef As AcDb.BlockReference = AddInsert(ModSpc, StrBlkRec, SupExtPoint2d.To3D(StrDat.RimLoc), StrDat.StrDia, StrDat.StrAng, AttDic)

        RegAppAdd(ActDbs, "DSMW_UPDATE")
        Dim XdaSet As New AcDb.ResultBuffer
        With XdaSet
            .Add(New AcDb.TypedValue(AcDb.DxfCode.ExtendedDataRegAppName, "DSMW_UPDATE"))
            ' Structures carry only the key, with no handles, unlike pipes.
            .Add(New AcDb.TypedValue(AcDb.DxfCode.ExtendedDataAsciiString, Str2Ds))
        End With
        StrBlkRef.XData = XdaSet

        'Adds structure extended data
        Dim ExtDat As New Dictionary(Of String, String)
        ExtDat.Add("NAME", StrDat.StrNam)
        ExtDat.Add("DESC", StrDat.StrDes)
        ExtDat.Add("INVINN", StrDat.InvInn)
        ExtDat.Add("INVOUT", StrDat.InvOut)
        ExtDat.Add("STRMAT", StrDat.StrMat)
        ExtDat.Add("STRTHK", StrDat.StrThk)
        ExtDat.Add("RIMELV", StrDat.RimElv)
        ExtDat.Add("SMPELV", StrDat.SmpElv)
        ExtDat.Add("TYPNAM", StrDat.TypNam)
        SupExtEntity.SetExtended(StrBlkRef, ExtDat, "DSMW_XDATA")

        'Add structure to the network group
        Dim NetGrp As AcDb.Group = NetOid.GetObject(AcDb.OpenMode.ForWrite)
        NetGrp.Append(StrBlkRef.ObjectId)
        Return StrBlkRef.ObjectId
    End Function
    'Adds 3D Structure graphics used for viewing with 3D tools
    'Adds structure graphics used for the 3D structure
    ''' <summary> Adds structure geometry and links Xdata to it. </summary> <history> </history>
    Public Function StructureAdd3D(StrObj As NetStructure, DrwMod As Draw3dMode) As AcDb.ObjectId
        Dim RimPnt As New AcGeo.Point3d(StrObj.RimLoc.X, StrObj.RimLoc.Y, StrObj.RimElv)
        Dim SmpPnt As New AcGeo.Point3d(StrObj.RimLoc.X, StrObj.RimLoc.Y, StrObj.SmpElv)
        Dim StrEnt As AcDb.Entity = Nothing
        If StrObj.TypNam = "Cylinder" Then
            If DrwMod = Draw3dMode.UseSol Then
                Dim StrSol As New AcDb.Solid3d
                ' Height is |Rim − Smp|. The frustum is built centred on the origin, so it is
                ' moved below.
                StrSol.CreateFrustum(Math.Abs(RimPnt.Z - SmpPnt.Z), StrObj.StrDia, StrObj.StrDia, StrObj.StrDia)
                ' This moves the solid to the structure's position with its centre halfway between
                ' rim and sump. For example, rim 100 and sump 94 give height 6 and centre z 97.
                Dim StrDsp As New AcGeo.Vector3d(RimPnt.X, RimPnt.Y, StrObj.RimElv - ((StrObj.RimElv - StrObj.SmpElv) * 0.5))
                StrSol.TransformBy(AcGeo.Matrix3d.Displacement(StrDsp))
                ActSpc.AppendEntity(StrSol)
                ActTrn.AddNewlyCreatedDBObject(StrSol, True)
                StrEnt = StrSol
            ElseIf DrwMod = Draw3dMode.UseThk Then
                Dim StrCir As AcDb.Circle = AddCircle(ActSpc, RimPnt, StrObj.StrDia).GetObject(AcDb.OpenMode.ForWrite)
                ' Negative thickness extends the circle down from the rim. For example, rim 100
                ' and sump 94 give −6.
                StrCir.Thickness = -(RimPnt.Z - SmpPnt.Z)
                StrEnt = StrCir
            End If
        End If
        If Not StrEnt Is Nothing Then
            RegAppAdd(ActDbs, PipThrSig)
            Dim StrXdt As New AcDb.ResultBuffer
            StrXdt.Add(New AcDb.TypedValue(AcDb.DxfCode.ExtendedDataRegAppName, PipThrSig))
            StrXdt.Add(New AcDb.TypedValue(AcDb.DxfCode.ExtendedDataAsciiString, Str3Ds))
            StrXdt.Add(New AcDb.TypedValue(AcDb.DxfCode.ExtendedDataHandle, StrObj.StrOid.Handle))
            StrEnt.XData = StrXdt
            Return StrEnt.ObjectId
        End If
        ' Non-Cylinder structures, or another draw mode, return ObjectId.Null.
        Return Nothing
    End Function
    'Returns a NetStructure structure from a Structure (BlockReference) object
    ''' <summary> Retrieves a NetStructure structure from a block reference. </summary> <history> </history>
    Public Function StructureGetInfo(BlkRef As AcDb.BlockReference) As NetStructure
        Dim StrObj As New NetStructure
        StrObj.StrOid = BlkRef.ObjectId
        ' The insert rotation is in radians; StrAng is kept in degrees.
        StrObj.StrAng = GenDouble.ToDegrees(BlkRef.Rotation)
        StrObj.RimLoc = SupExtPoint3d.To2D(BlkRef.Position)
        ' Position Z is used only when RIMELV is absent from the extended data.
        StrObj.RimElv = BlkRef.Position.Z
        Dim ExtDat As Dictionary(Of String, String) = SupExtEntity.GetExtended(BlkRef, "DSMW_XDATA")
        If ExtDat.ContainsKey("NAME") Then StrObj.StrNam = ExtDat("NAME")
        If ExtDat.ContainsKey("DESC") Then StrObj.StrDes = ExtDat("DESC")
        If ExtDat.ContainsKey("INVINN") Then StrObj.InvInn = ExtDat("INVINN")
        If ExtDat.ContainsKey("INVOUT") Then StrObj.InvOut = ExtDat("INVOUT")
        If ExtDat.ContainsKey("STRMAT") Then StrObj.StrMat = ExtDat("STRMAT")
        If ExtDat.ContainsKey("RIMELV") Then StrObj.RimElv = ExtDat("RIMELV")
        If ExtDat.ContainsKey("SMPELV") Then StrObj.SmpElv = ExtDat("SMPELV")
        If ExtDat.ContainsKey("TYPNAM") Then StrObj.TypNam = ExtDat("TYPNAM")
        If StrObj.TypNam = "Cylinder" Then
            ' Cylinder sizes come from the X scale. Rectangle length and width come from the X and
            ' Y scales.
            StrObj.StrDia = BlkRef.ScaleFactors.X
        ElseIf StrObj.TypNam = "Rectangle" Then
            StrObj.StrLen = BlkRef.ScaleFactors.X
            StrObj.StrWid = BlkRef.ScaleFactors.Y
        End If
        Return StrObj
    End Function
    'Returns a null structure object Id
    Public Function StructureNull() As AcDb.ObjectId
        Return AcDb.ObjectId.Null
    End Function
    'Returns a list of structure objects
    Public Function StructuresSelect(CurEdt As AcEd.Editor) As List(Of AcDb.ObjectId)
        Dim SelSet As New List(Of AcDb.ObjectId)()
        ' The plug-in's structures are inserts carrying DSMW_UPDATE xdata keyed as 2D structures.
        Dim oSelFils As New List(Of AcDb.TypedValue)()
        oSelFils.Add(New AcDb.TypedValue(0, "INSERT"))
        oSelFils.Add(New AcDb.TypedValue(1001, "DSMW_UPDATE"))
        Dim oSelRes As AcEd.PromptSelectionResult = ActEdt.GetSelection(New AcEd.SelectionFilter(oSelFils.ToArray))
        If oSelRes.Status = AcEd.PromptStatus.OK Then
            Using Trn As AcDb.Transaction = ActDbs.TransactionManager.StartTransaction
                For Each ObjId As AcDb.ObjectId In oSelRes.Value.GetObjectIds
                    If UpdateKey(ObjId.GetObject(AcDb.OpenMode.ForRead)) = Str2Ds Then SelSet.Add(ObjId)
                Next
                Trn.Commit()
            End Using
        End If
        Return SelSet
    End Function
    'Removes pipe 3d graphics for a list of pipes
    ''' <summary> Removes pipe graphics from the database for a list of pipes. </summary> <history> </history>
    Public Sub Remove3D(RefLst As List(Of AcDb.ObjectId))
        ' Code 0 limits the match to solids and circles. Code 1001 limits it to entities carrying
        ' PipThrSig xdata, which covers both pipe and structure 3D views.
        Dim SelFil As AcDb.TypedValue() = {New AcDb.TypedValue(0, "3DSOLID,CIRCLE"),
                                           New AcDb.TypedValue(1001, PipThrSig)}
        Dim selRes As AcEd.PromptSelectionResult = ActEdt.SelectAll(New AcEd.SelectionFilter(SelFil))
        If selRes.Status = AcEd.PromptStatus.OK Then
            Dim PipOid As AcDb.ObjectId
            For Each EntOid As AcDb.ObjectId In selRes.Value.GetObjectIds
                Dim PipEnt As AcDb.Entity = EntOid.GetObject(AcDb.OpenMode.ForRead)
                Dim PipXtd As Array = PipEnt.GetXDataForApplication(PipThrSig).AsArray
                If PipXtd.Length > 0 Then
                    ' Position 2 holds the handle of the 2D pipe or structure the view was built
                    ' from. A view is erased only when that source is in RefLst.
                    Dim PipRef As Object = PipXtd(2).Value
                    PipOid = ObjMix2Oid(PipRef)
                    If RefLst.Contains(PipOid) Then
                        PipEnt.UpgradeOpen()
                        PipEnt.Erase()
                    End If
                End If
            Next
        End If
    End Sub
    'Returns a list of objects after initially selecting all objects in its categorical filters list
    Public Function SelectParts(CurEdt As AcEd.Editor) As List(Of AcDb.ObjectId)
        Dim SelSet As New List(Of AcDb.ObjectId)()

        Return SelSet
    End Function

End Module
