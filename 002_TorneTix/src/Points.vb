Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports DotNetSupp
Imports System.Data.OleDb
Imports System.IO


''' <summary>
''' Most members here call ObjectId.GetObject or TopTransaction, so they must run while the caller
''' has a transaction open on the active drawing. That caller commits or aborts every change made
''' here.
''' </summary>
Public Module Points
  'Point Dictionaries
  Public AutDic As New Dictionary(Of String, PointFormat)
  ''' <summary>
  ''' Filled by FullDescRead and applied in dictionary order by FullDescParse.
  ''' </summary>
  Public DesDic As New Dictionary(Of String, String)
  'Module Level Variables
  Friend PntFmt As Boolean = GenRegistry.RegGetValue("MapWorks", "AppPntSet", "PntFmt", False)
  ''' <summary>
  ''' Switches FullDescParse between plain, case-sensitive Replace and case-insensitive regular
  ''' expressions.
  ''' </summary>
  Friend DesReg As Boolean = GenRegistry.RegGetValue("MapWorks", "AppPntSet", "DesReg", False)
  ''' <summary>
  ''' Loads the description and auto-format tables that the settings dialog writes, with the switches.
  ''' </summary>
  Sub New()
    FullDescRead(DesDic, MapDefault.GenDatFol + "\default.drt")
    AutoFormatRead(AutDic, MapDefault.GenDatFol + "\default.aft")
  End Sub
  'Module Constants
  Public Const PntGrpTmp As String = "TempPointGroup"

  ''' <summary>
  ''' ValPik tells whether a point was chosen. PntOid is Null for a plain pick that matched no
  ''' existing point.
  ''' </summary>
  Public Structure PickPoint
    Public PntNam As String
    Public PntLoc As Point3d
    Public PntOid As ObjectId
    Public ValPik As Boolean
  End Structure

  ''' <summary>
  ''' The field order here is not the file order. The file stores SclFac before RotAng.
  ''' </summary>
  Public Structure PointFormat
    Dim VisSta As String
    Dim InsLay As String
    Dim InsCol As String
    Dim PntLay As String
    Dim ElvLay As String
    Dim DesLay As String
    Dim RotAng As Double
    Dim SclFac As Double
  End Structure

  ''' <summary>
  ''' Inserts one point block per list entry, or moves an existing block with the same number, and
  ''' returns the ids of newly inserted blocks only. With IgnExi True, a number already in the
  ''' drawing is skipped entirely: it is not moved, not rewritten, not formatted and not grouped. A
  ''' "&lt;Auto&gt;" number takes the next free integer after the highest numeric point number found
  ''' in model space.
  ''' </summary>
  Public Function Add(ByRef PntLst As List(Of SurveyPoint), ByVal IgnExi As Boolean, Optional ByVal PntGrp As String = "") As List(Of ObjectId)
    Add = New List(Of ObjectId)

    Dim AttLst As New List(Of String)

    Dim BlkNam As String
    Dim NamStr As String

    BlkNam = MapDefault.PntSymNam

    Dim PntHgt As Double
    PntHgt = SupExtDatabase.ActDbs.Textsize
    ' Indicating that we are using F
    Dim PntElv As String = "F"

    Dim TxtLst As List(Of AttributeDefinition)

    Dim BlkTblRec As BlockTableRecord
    Dim BlkTbl As BlockTable

    Dim BlkExi As Dictionary(Of String, ObjectId)

    Dim MdlSpc As BlockTableRecord

    Dim NxtNum As Integer

    Dim NumPer As Integer

    Dim ObjIds As ObjectIdCollection

    Dim Trans As Transaction

    Dim AttDef As AttributeDefinition

    Dim Entity As Entity
    Dim EntOid As ObjectId
    Dim InsBlk As BlockReference
    Dim NewNum As String
    Dim TagOid As ObjectId
    Dim TxtRef As AttributeReference

    Dim ObjBlk As BlockReference
    Dim PntDat As SurveyPoint
    Dim PntTxtd As AttributeDefinition
    Dim PntTxtr As AttributeReference
    Dim Reslts As ResultBuffer
    Dim RelVct As Vector3d
    Dim RefOid As ObjectId
    Dim RefPer As Short

    Dim RefAtc As AttributeCollection

    Dim RefBlk As BlockReference

    Dim RefOid2 As ObjectId
    Dim RecPnt As String
    Dim InsTxt As AttributeReference
    Dim TempPer As Short
    Dim TagOid2 As ObjectId
    Dim AutPnt As KeyValuePair(Of String, PointFormat)
    Dim PrpMtc As Boolean
    Dim CmpLst As List(Of String)
    Dim TxtCmp As String
    Dim DynPrp As DynamicBlockReferencePropertyCollection
    Dim DynRef As DynamicBlockReferenceProperty
    Dim RotDel As Double
    Dim TagOid3 As ObjectId
    Dim TxtRef3 As AttributeReference
    Dim SymDic As String
    Dim SymGrp As DBDictionary
    Dim AppGrp As Group

    Dim NumDec As Integer
    Dim AttVal As List(Of String)
    Dim AttDes As List(Of String)
    Dim AttLvl As List(Of String)

    NumDec = SupExtEditor.Decimals(SupExtEditor.ActEdt())
    ' Builds a fixed-point format string from the drawing's decimal count. For example, 3 decimals
    ' gives "F3", which writes 123.4567 as "123.457".
    NamStr = PntElv & NumDec.ToString

    ' Converts Point Attribute Name and elevation strings into lists...
    AttVal = New List(Of String)(MapDefault.PntAttNam.Split(","c))
    AttDes = New List(Of String)(MapDefault.PntAttDes.Split(","c))
    AttLvl = New List(Of String)(MapDefault.PntAttElv.Split(","c))

    ' MAKE SURE BLOCK EXISTS AND LOADED...
    If SupExtBlockRec.LoadFromPath(MapDefault.GenPntFol, BlkNam) Then
      NxtNum = 0
      ObjIds = New ObjectIdCollection

      ' SETUP TABLES...
      BlkExi = New Dictionary(Of String, ObjectId)
      Trans = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
      MdlSpc = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
      BlkTbl = CType(SupExtDatabase.ActDbs.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)

      BlkTblRec = CType(CType(BlkTbl, SymbolTable)(BlkNam).GetObject(OpenMode.ForRead, False), BlockTableRecord)
      ' OPEN SYMBOL TABLE AND LOOK FOR MATCH...
      TxtLst = New List(Of AttributeDefinition)
      ' Attribute definitions are collected once, and every new insert gets one reference per
      ' definition.
      For Each EntOid In BlkTblRec
        Entity = DirectCast(EntOid.GetObject(OpenMode.ForRead), Entity)
        ' IF IT IS DEFINITION RECORD STORE IT FOR ATTRIBUTE REFERENCES
        If TypeOf Entity Is AttributeDefinition Then
          AttDef = CType(Entity, AttributeDefinition)
          TxtLst.Add(AttDef)
        End If   ' OF TYPE IF
      Next

      ' Blocks on locked layers are opened too (forceOpenOnLockedLayer), so their numbers still
      ' count as taken. The first block carrying a number keeps it in BlkExi, and each later one
      ' is only reported as a duplicate.
      For Each EntOid In MdlSpc
          Entity = DirectCast(EntOid.GetObject(OpenMode.ForRead, False, True), Entity)
          ' SEE IF WE HAVE BLOCK INSERTION...
          If TypeOf Entity Is BlockReference Then

              ' IDENTIFY REFERENCE...
              InsBlk = CType(Entity, BlockReference)

              ' CHECK TO SEE IF IT HAS ANY ATTRIBUTES...
              If InsBlk.AttributeCollection.Count > 0 Then
                  ' LOOK FOR POINT NUMBER ATTRIBUTE AND BUILD DICTIONARY...
                  NewNum = ""
                  For Each TagOid In InsBlk.AttributeCollection
                      TxtRef = CType(TagOid.GetObject(OpenMode.ForRead), AttributeReference)
                      ' This scan compares tags exactly as stored, while the update loop below
                      ' upper-cases them first. The tag lists from MapDefault therefore need
                      ' upper-case entries to match in both places.
                      If AttVal.Contains(TxtRef.Tag) Then
                          NewNum = TxtRef.TextString
                          Exit For
                      End If
                  Next
                  ' SEE IF WE HAVE SOMETHING...
                  If NewNum.Length > 0 Then
                      ' SEE IF WE HAVE A MATCH...
                      If Not BlkExi.ContainsKey(NewNum) Then
                          ' ADD NEW ENTRY...
                          BlkExi.Add(NewNum, EntOid)

                          ' STORE NEXT NUMBER...
                          If IsNumeric(NewNum) Then NxtNum = Math.Max(NxtNum, DotNetSupp.GenStrings.ToInteger(NewNum))
                      Else
                          ' NOTIFY OF DUPLICATE POINT...
                          SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Point Number [" & NewNum & "] Appears Duplicated !!!", True)
                      End If   ' CONTAINS KEY IF
                  End If   ' NUM ATTACH IF
              End If   ' ATTRIBUTE COLLECTION IF
          End If   ' BLOCK REFERENCE IF
      Next

      ' FIX STARTUP VALUE IF LARGER...
      NxtNum = CInt(IIf(NxtNum = 0, 1, NxtNum + 1))

      ' ADD EACH POINT IN LIST...
      RefPer = 0
      NumPer = 0

      ' REGISTER APPLICATION...
      SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, "DSMW_UPDATE")

      ' INIT PROGRESS BAR...
      If PntLst.Count > 1 Then SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Posting: ", 100)

      ' LOOP THROUGH LIST OF POINTS...
      For Each PntDat In PntLst

        ' CHANGE MARKER TO NUMBER..
        If PntDat.Point = "<Auto>" Then
          PntDat.Point = NxtNum.ToString
          NxtNum += 1
        End If

        ' SEE IF WE HAVE SOMETHING THAT IS DUPLICATED...
        ObjBlk = Nothing
        ' BlkExi also receives every number inserted during this loop. A number repeated within
        ' PntLst is therefore inserted once, and its later entries move that same block.
        If Not BlkExi.ContainsKey(PntDat.Point) Then
          ObjBlk = New BlockReference(PntDat.Location, CType(BlkTbl, SymbolTable)(BlkNam))

          ' SET DATABASE DEFAULTS...
          ObjBlk.SetDatabaseDefaults()

          With ObjBlk
              ' The symbol is scaled by the drawing text size on all three axes. For example,
              ' TEXTSIZE 2.5 gives scale factors 2.5, 2.5, 2.5.
              .ScaleFactors = New Scale3d(PntHgt, PntHgt, PntHgt)
              .LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs(), PntDat.Layer, -1)
          End With

          ' ADD BLOCK TO TABLE AND TRANSACTION...
          MdlSpc.AppendEntity(ObjBlk)
          ' The block has to be database-resident before attribute references can be appended to
          ' it. That is why it is added to model space and the transaction before the attribute
          ' loop.
          Trans.AddNewlyCreatedDBObject(ObjBlk, True)

          PntDat.ObjectId = ObjBlk.ObjectId
          ' Only newly inserted blocks are returned. Blocks that were moved still go into ObjIds,
          ' so they are formatted and grouped, but they are not returned to the caller.
          Add.Add(ObjBlk.ObjectId)

          ' IF WE HAVE ATTRIBUTES DEFINED, ADD EACH TO REFERENCE
          If BlkTblRec.HasAttributeDefinitions Then
            ' LOOP THROUGH EACH DEFINITION BUILDING & ADDING REFERENCE...
            For Each PntTxtd In TxtLst
              ' CREATE NEW REFERENCE...
              PntTxtr = New AttributeReference
              Using PntTxtr
                ' DEFAULTS AND TRANSFORM...
                PntTxtr.SetDatabaseDefaults()
                ' BlockTransform carries the TEXTSIZE scale set above, so each attribute lands
                ' where the definition sits inside the scaled block.
                PntTxtr.SetAttributeFromBlock(PntTxtd, ObjBlk.BlockTransform)

                ' ADD TO BLOCK AND TRANSACTION...
                ObjBlk.AttributeCollection.AppendAttribute(PntTxtr)
                Trans.AddNewlyCreatedDBObject(PntTxtr, True)
              End Using
            Next
          End If

          ' SEE IF WE NEED TO ADD EXTENDED DATA TO TEXT...
          If Not PntDat.Extended Is Nothing Then
            SupExtEntity.SetExtended(ObjBlk, PntDat.Extended, "DSMW_XDATA")
          End If

          ' SET UPDATEABLE TAG...
          Reslts = New ResultBuffer
          Try
            ' Group code 1001 starts the XData for the named application, and 1000 adds a string
            ' value to it. Assigning XData replaces any earlier XData for that application on the
            ' block.
            Reslts.Add(New TypedValue(1001, "DSMW_UPDATE"))
            Reslts.Add(New TypedValue(1000, "FU1"))
            ObjBlk.XData = Reslts
          Finally
            Reslts.Dispose()
          End Try

          ' ADD TO LABEL DICTIONARY...
          BlkExi.Add(PntDat.Point, ObjBlk.ObjectId)
        ElseIf Not IgnExi Then
          ' ADJUST RELOCATE POINT...
          ObjBlk = CType(Trans.GetObject(BlkExi(PntDat.Point), OpenMode.ForWrite), BlockReference)
          ' Moves the existing block by the difference between its insertion point and the new
          ' location. Attributes move with it, and the attribute loop below then rewrites their
          ' values.
          RelVct = ObjBlk.Position.GetVectorTo(PntDat.Location)
          ObjBlk.TransformBy(Matrix3d.Displacement(RelVct))
        End If

        ' WHAT TO DO WITH ATTRIBUTES...
        If Not ObjBlk Is Nothing Then
          ' BUILD ATTRIBUTES...
          If BlkTblRec.HasAttributeDefinitions Then
            ' LOOP THROUGH ATTRIBUTES ASSIGNING VALUE ACCORDINGLY...
            For Each TagOid2 In ObjBlk.AttributeCollection
              PntTxtr = CType(TagOid2.GetObject(OpenMode.ForWrite), AttributeReference)
              If AttVal.Contains(PntTxtr.Tag.ToUpper) Then
                PntTxtr.TextString = PntDat.Point
              ElseIf AttDes.Contains(PntTxtr.Tag.ToUpper) Then
                PntTxtr.TextString = PntDat.RawDescription
              ElseIf AttLvl.Contains(PntTxtr.Tag.ToUpper) Then
                ' An elevation attribute holding a field is refreshed rather than overwritten, so
                ' its field link survives. Plain text gets the elevation formatted with the
                ' drawing's decimal setting.
                If PntTxtr.HasFields Then
                  ' Need to run a field update here...
                  SupExtAttributeRef.FieldUpdate(PntTxtr, ObjBlk.ObjectId)
                Else
                  ' The value comes from PntDat.Elevation, not from the Z of the insertion point.
                  ' An existing block that is moved keeps its old Z when the location has a
                  ' different one, yet its text shows the new value.
                  PntTxtr.TextString = PntDat.Elevation.ToString(NamStr)
                End If
              End If
              PntTxtr.Dispose()
            Next
          End If

          ' ADD TO LIST OBJECT ID...
          ObjIds.Add(ObjBlk.ObjectId)
        End If

        ' DISPOSE OF REFERENCE BLOCK...
        If Not ObjBlk Is Nothing Then ObjBlk.Dispose()

        ' SET NUMBER OF POINTS COMPLETED TO?
        NumPer += 1

        ' SHOW PROGRESS BAR
        If PntLst.Count > 1 Then
          ' Progress is tracked as a whole percent, and the bar is bumped only when that percent
          ' changes. This keeps the bumps within the 100 steps given to ProgressInit. With 400
          ' points, the bar moves on every fourth point.
          TempPer = CShort(NumPer / PntLst.Count * 100)
          If TempPer <> RefPer Then
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
            RefPer = TempPer
          End If
        End If
      Next

      ' COMPLETE PROGRESS BAR...
      If PntLst.Count > 1 Then SupExtEditor.ProgressStop(SupExtEditor.ActEdt())

      ' ONLY DO THIS IF WE HAVE SOMETHING TO DO...
      If PntFmt AndAlso AutDic.Count > 0 Then
        ' SETUP PROGRESS BAR...
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Formatting:", ObjIds.Count)

        ' LOOP THROUGH EACH OID BUILDING LIST OF POINT NUMBERS...
        For Each RefOid In ObjIds
          ' GET OBJECT...
          RefBlk = CType(Trans.GetObject(RefOid, OpenMode.ForRead, False, True), BlockReference)

          ' TEST FOR ATTRIBUTES...
          RefAtc = RefBlk.AttributeCollection
          ' The formatting pass matches AutDic keys against the words of the description attribute
          ' (AttDes), split on single spaces and upper-cased.
          If RefAtc.Count > 0 Then
            ' GET POINT NUMBER...
            RecPnt = ""
            For Each RefOid2 In RefAtc
              ' GET REFERENCE STRUCTURE...
              InsTxt = CType(RefOid2.GetObject(OpenMode.ForWrite), AttributeReference)
              Using InsTxt
                ' SEE IF WE HAVE POINT NUMBER ATTRIBUTE...
                If AttDes.Contains(InsTxt.Tag) Then
                  RecPnt = InsTxt.TextString
                  Exit For
                End If
              End Using
            Next

            ' SEE IF WE HAVE POINT NUMBER TO CHECK AGAINST...
            If RecPnt.Length > 0 Then
              ' SPLIT FOR SEARCHING MATCH...
              CmpLst = New List(Of String)(RecPnt.ToUpper.Split(" "c))

              ' SEE IF WE HAVE MATCHES...
              For Each AutPnt In AutDic
                PrpMtc = False
                For Each TxtCmp In CmpLst
                  ' PERFORM COMPARE USING LIKE FROM VISUAL BASIC...
                  If TxtCmp Like AutPnt.Key.ToUpper Then
                    PrpMtc = True
                    Exit For
                  End If
                Next

                ' SEE IF WE FOUND A MATCH...
                If PrpMtc Then
                  ' SET VISIBILITY IF WE HAVE DYNAMIC BLOCK
                  ' AND VISIBILITY IS DEFINED...
                  With AutPnt.Value
                      ' The visibility state is set only on dynamic blocks, and only through a
                      ' property named exactly "Visibility". An empty VisSta leaves the block
                      ' alone.
                      If .VisSta.Length > 0 AndAlso RefBlk.IsDynamicBlock Then
                          DynPrp = RefBlk.DynamicBlockReferencePropertyCollection
                          For Each DynRef In DynPrp
                              If DynRef.PropertyName = "Visibility" Then DynRef.Value = .VisSta
                          Next
                      End If
                  End With

                  ' INSERT POINT...
                  With AutPnt.Value
                      ' SET LAYER...
                      If .InsLay.Length > 0 Then RefBlk.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs(), AutPnt.Value.InsLay, -1)

                      ' SET COLOR...
                      If AutPnt.Value.InsCol.Length > 0 Then RefBlk.ColorIndex = SupExtColor.String2Index(AutPnt.Value.InsCol)

                      ' SCALE FACTOR
                      If AutPnt.Value.SclFac <> 1 Then RefBlk.TransformBy(Matrix3d.Scaling(AutPnt.Value.SclFac, RefBlk.Position))

                      ' SET ROTATION...
                      If AutPnt.Value.RotAng <> 0 Then
                          ' RotAng is in degrees and is applied as an absolute angle, by rotating
                          ' the difference about the insertion point. For example, if the block is
                          ' at 0.5 rad and RotAng is 90 (1.5708 rad), it is rotated by 1.0708 rad.
                          ' Differences under 0.0001 rad are left alone, and a RotAng of 0 never
                          ' resets the rotation.
                          If Not GenDouble.FuzzEqual(RefBlk.Rotation, GenMath.Deg2Rad(AutPnt.Value.RotAng), 0.0001) Then
                              RotDel = GenMath.Deg2Rad(AutPnt.Value.RotAng) - RefBlk.Rotation
                              RefBlk.TransformBy(Matrix3d.Rotation(RotDel, New Vector3d(0, 0, 1), RefBlk.Position))
                          End If
                      End If
                  End With

                  ' WHAT TO DO WITH ATTRIBUTES...
                  ' LOOP THROUGH ATTRIBUTES ASSIGNING VALUE ACCORDINGLY...
                  For Each TagOid3 In RefAtc
                      TxtRef3 = CType(TagOid3.GetObject(OpenMode.ForWrite), AttributeReference)
                      ' Each attribute kind can be moved to its own layer. An empty layer name
                      ' leaves that attribute on its current layer.
                      If AttVal.Contains(TxtRef3.Tag) Then
                          With AutPnt.Value
                              ' SET LAYER...
                              If .PntLay.Length > 0 Then TxtRef3.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs(), AutPnt.Value.PntLay, -1)
                          End With
                      ElseIf AttLvl.Contains(TxtRef3.Tag) Then
                          With AutPnt.Value
                              ' SET LAYER...
                              If .ElvLay.Length > 0 Then TxtRef3.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs(), AutPnt.Value.ElvLay, -1)
                          End With
                      ElseIf AttDes.Contains(TxtRef3.Tag) Then
                          With AutPnt.Value
                              ' SET LAYER...
                              If .DesLay.Length > 0 Then TxtRef3.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs(), AutPnt.Value.DesLay, -1)
                          End With
                      End If
                  Next

                End If
              Next
            End If
          End If

          SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
        Next
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
      End If

      ' SEE IF WE NEED TO ADD POINTS TO A GROUP...
      If PntGrp.Length > 0 Then

          ' Point groups live in the drawing's group dictionary under the key "DSPG_" plus the
          ' group name. Every Group* routine below builds the key the same way.
          SymDic = "DSPG_" & PntGrp
          SymGrp = CType(Trans.GetObject(SupExtDatabase.ActDbs().GroupDictionaryId, OpenMode.ForWrite), DBDictionary)

          Using SymGrp
              AppGrp = Nothing
              If Not SymGrp.Contains(SymDic) Then
                  ' A missing group is created as selectable, and its dictionary key, not this
                  ' description text, is what identifies it.
                  AppGrp = New Group("Added: " & Format(Now, ""), True)

                  SymGrp.SetAt(SymDic, AppGrp)
                  Trans.AddNewlyCreatedDBObject(AppGrp, True)
              Else
                  ' An existing group is reused and the points are added to its current members.
                  AppGrp = CType(Trans.GetObject(CType(SymGrp(SymDic), ObjectId), OpenMode.ForWrite), Group)
              End If

              ' ADD POINTS TO NEW GROUP...
              SupExtGroup.AddObjectIds(AppGrp, ObjIds)
              AppGrp.Dispose()
          End Using
      End If

    End If   ' load block if

    ' SEE IF WE NEED TO ADD POINTS TO A GROUP...
    If PntGrp.Length > 0 AndAlso PntGrp.ToUpper <> "_ALL POINTS" Then
        ' ADD GROUP...
        GroupAdd(PntGrp)

        ' MOVE POINTS INTO THEIR GROUP...
        GroupPointsAdd(PntGrp, AttLst)
    End If
  End Function

  Public Sub Delete(ByVal PntOid As ObjectId)
    Dim PntEnt As Entity

    ' DELETE BLOCK INSERTION...
    PntEnt = CType(PntOid.GetObject(OpenMode.ForWrite), Entity)
    PntEnt.Erase()
  End Sub

    ''' <summary>
    ''' An empty list leaves the grid untouched. Otherwise all rows and columns are rebuilt, and
    ''' each row's Tag holds the block's ObjectId.
    ''' </summary>
    Public Sub FillGrid(ByRef WrkGrd As DataGridView, ByRef PntLst As List(Of SurveyPoint))
        Dim DspNdx As Integer
        Dim NthNdx As Integer
        Dim EltNdx As Integer
        Dim ElvNdx As Integer
        Dim DesNdx As Integer
        Dim PntNdx As Integer

        Dim PntDat As SurveyPoint
        Dim WrkRow As DataGridViewRow

        If PntLst.Count > 0 Then
            ' TURN OFF COMPONENT UPDATE...
            WrkGrd.SuspendLayout()

            ' CLEAR AND SETUP GRID...
            WrkGrd.Rows.Clear()
            WrkGrd.Columns.Clear()

            ' SETUP GRID WITH DEFINITIONS...
            PntNdx = -1
            If MapDefault.PntUseNam Then
                PntNdx = WrkGrd.Columns.Add("Point", "Point")
            Else
                PntNdx = WrkGrd.Columns.Add("Point", "Point")
            End If

            NthNdx = WrkGrd.Columns.Add("Northing", "Northing")
            EltNdx = WrkGrd.Columns.Add("Easting", "Easting")
            ElvNdx = WrkGrd.Columns.Add("Elevation", "Elevation")
            DesNdx = WrkGrd.Columns.Add("Description", "Description")
            WrkGrd.Columns(DesNdx).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

            ' SETUP DATA HOLDING...
            DspNdx = 0

            ' BUILD THE DATA GRID...
            WrkGrd.Rows.Add(PntLst.Count)
            For Each PntDat In PntLst
                WrkRow = WrkGrd.Rows(DspNdx)
                WrkRow.Tag = PntDat.ObjectId

                ' SET VALUES...
                If IsNumeric(PntDat.Point) Then
                    ' Numeric point numbers are stored as integers so the column sorts
                    ' numerically.
                    WrkRow.Cells(PntNdx).Value = DotNetSupp.GenStrings.ToInteger(PntDat.Point)
                Else
                    WrkRow.Cells(PntNdx).Value = PntDat.Point
                End If
                WrkRow.Cells(NthNdx).Value = PntDat.Northing
                WrkRow.Cells(EltNdx).Value = PntDat.Easting
                WrkRow.Cells(ElvNdx).Value = PntDat.Elevation
                WrkRow.Cells(DesNdx).Value = PntDat.RawDescription

                DspNdx += 1
            Next

            ' GIVE BACK CONTROL...
            WrkGrd.CurrentCell = Nothing
            WrkGrd.AutoResizeColumns()

            ' LET GUI MOVE AGAIN...
            WrkGrd.ResumeLayout()
        End If   ' POINT LIST COUNT IF
    End Sub

    Public Function GetAll() As List(Of SurveyPoint)
        GetAll = New List(Of SurveyPoint)

        Dim SlcFlt As SelectionFilter

        Dim EntLst As List(Of TypedValue)

        EntLst = New List(Of TypedValue)
        ' DXF group code 0 filters by entity type, so only block inserts (INSERT) reach the loop.
        EntLst.Add(New TypedValue(0, "INSERT"))

        SlcFlt = New SelectionFilter(EntLst.ToArray())

        ' TAKE CARE OF INCLUSIVE WINDOWED AREA...
        Dim ObjRes As PromptSelectionResult = SupExtEditor.ActEdt().SelectAll(SlcFlt)
        If ObjRes.Status = PromptStatus.OK Then
            ' SETUP ATTRIBUTE NAMES...
            Dim AttNam As List(Of String) = New List(Of String)(MapDefault.PntAttNam.Split(","c))

            ' LOOP THROUGH EACH OBJECT FILTERING OUT CONFLICTS...
            For Each EntOid As ObjectId In ObjRes.Value.GetObjectIds
                Dim EntVal As Entity = CType(EntOid.GetObject(OpenMode.ForRead), Entity)

                ' CHECK TO SEE IF WE HAVE REFERENCE...
                If TypeOf EntVal Is BlockReference Then
                    Dim PntFnd As Boolean = False

                    ' LOOP THROUGH ATTRIBUTES LOOKING FOR A MATCH...
                    With CType(EntVal, BlockReference)
                        For Each AttOid As ObjectId In .AttributeCollection
                            With CType(AttOid.GetObject(OpenMode.ForRead), AttributeReference)
                                If AttNam.Contains(.Tag) Then
                                    PntFnd = True : Exit For
                                End If
                            End With
                        Next

                        ' FIND IN RANGE...
                        If PntFnd Then GetAll.Add(Block2Survey(CType(EntVal, BlockReference)))
                    End With
                End If
            Next
        End If

        ' SORT THE LIST...
        GetAll.Sort(AddressOf SvyPntComp)
    End Function

    Public Function GetCrossing(ByVal ChkExt As Extents3d) As List(Of SurveyPoint)
        GetCrossing = New List(Of SurveyPoint)

        Dim SlcFlt As SelectionFilter

        Dim EntLst As List(Of TypedValue)

        EntLst = New List(Of TypedValue)
        EntLst.Add(New TypedValue(0, "INSERT"))

        SlcFlt = New SelectionFilter(EntLst.ToArray())

        ' TAKE CARE OF INCLUSIVE WINDOWED AREA...
        Dim ObjRes As PromptSelectionResult = SupExtEditor.ActEdt().SelectCrossingWindow(ChkExt.MinPoint, ChkExt.MaxPoint, SlcFlt)
        If ObjRes.Status = PromptStatus.OK Then
            ' LOOP THROUGH EACH OBJECT FILTERING OUT CONFLICTS...
            For Each EntOid As ObjectId In ObjRes.Value.GetObjectIds
                Dim EntVal As Entity = CType(EntOid.GetObject(OpenMode.ForRead), Entity)

                ' CHECK TO SEE IF WE HAVE REFERENCE...
                If TypeOf EntVal Is BlockReference Then
                    Dim PntFnd As Boolean = False
                    Dim AttNam As List(Of String) = New List(Of String)(MapDefault.PntAttNam.Split(","c))

                    With CType(EntVal, BlockReference)
                        ' LOOP THROUGH ATTRIBUTES LOOKING FOR A MATCH...
                        For Each AttOid As ObjectId In .AttributeCollection
                            With CType(AttOid.GetObject(OpenMode.ForRead), AttributeReference)
                                If AttNam.Contains(.Tag) Then
                                    PntFnd = True : Exit For
                                End If
                            End With
                        Next

                        ' FIND IN RANGE...
                        If PntFnd Then GetCrossing.Add(Block2Survey(CType(EntVal, BlockReference)))
                    End With
                End If
            Next
        End If

        ' SORT THE LIST...
        GetCrossing.Sort(AddressOf SvyPntComp)
    End Function

    Public Function GetGroup(ByVal GrpNam As String) As List(Of SurveyPoint)
    GetGroup = New List(Of SurveyPoint)

    ' An empty or invalid name returns an empty list.
    If GenStrings.IsValid(GrpNam) Then
        If GrpNam.ToUpper = "_ALL POINTS" Then
            GetGroup = GetAll()
        Else
            Dim SymDic As String = "DSPG_" & GrpNam

            Dim SymGrp As DBDictionary = CType(SupExtDatabase.ActDbs.GroupDictionaryId.GetObject(OpenMode.ForRead), DBDictionary)
            Using SymGrp
                If SymGrp.Contains(SymDic) Then
                    Using AppGrp As Group = CType(SymGrp(SymDic).GetObject(OpenMode.ForRead), Group)
                        Dim EntOids() As ObjectId
                        EntOids = AppGrp.GetAllEntityIds

                        If EntOids.Length > 0 Then
                            Dim AttNam As List(Of String) = New List(Of String)(MapDefault.PntAttNam.Split(","c))

                            For Each EntOid As ObjectId In EntOids
                                ' Only objects of the exact AcDbBlockReference class are read, so
                                ' entities of any other class in the group are ignored.
                                If EntOid.ObjectClass.Name = "AcDbBlockReference" Then
                                    Using BlkRef As BlockReference = CType(EntOid.GetObject(OpenMode.ForRead), BlockReference)
                                        For Each AttOid As ObjectId In BlkRef.AttributeCollection
                                            Using AttRef As AttributeReference = CType(AttOid.GetObject(OpenMode.ForRead), AttributeReference)
                                                If AttNam.Contains(AttRef.Tag) Then
                                                    GetGroup.Add(Block2Survey(BlkRef)) : Exit For
                                                End If
                                            End Using
                                        Next
                                    End Using
                                End If
                            Next
                        End If
                    End Using
                End If
            End Using
        End If

        ' SORT THE LIST...
        GetGroup.Sort(AddressOf SvyPntComp)
    End If
End Function


    Public Function GetList(ByVal NumLst As List(Of String)) As List(Of SurveyPoint)
        GetList = New List(Of SurveyPoint)

        Dim SlcFlt As SelectionFilter

        Dim EntLst As List(Of TypedValue)

        EntLst = New List(Of TypedValue)
        EntLst.Add(New TypedValue(0, "INSERT"))

        SlcFlt = New SelectionFilter(EntLst.ToArray())

        ' TAKE CARE OF INCLUSIVE WINDOWED AREA...
        Dim ObjRes As PromptSelectionResult = SupExtEditor.ActEdt().SelectAll(SlcFlt)
        If ObjRes.Status = PromptStatus.OK Then
            Dim PntDat As SurveyPoint

            ' LOOP THROUGH EACH OBJECT FILTERING OUT CONFLICTS...
            For Each EntOid As ObjectId In ObjRes.Value.GetObjectIds
                Dim EntVal As Entity = CType(EntOid.GetObject(OpenMode.ForRead), Entity)

                ' CHECK TO SEE IF WE HAVE REFERENCE...
                If TypeOf EntVal Is BlockReference Then
                    ' GET BASE POINT DATA...
                    PntDat = Block2Survey(CType(EntVal, BlockReference))

                    ' CHECK TO SEE IF WE HAVE POINT AS APART OF LIST...
                    If NumLst.Contains(PntDat.Point) Then GetList.Add(PntDat)
                End If   ' BLOCK REFERENCE_IF
            Next
        End If

        ' SORT THE LIST...
        GetList.Sort(AddressOf SvyPntComp)
    End Function

    Public Function GetNext() As Integer

        Dim AttNam As List(Of String)
        Dim InsCnt As Long

        Dim ModSpc As BlockTableRecord

        ' RETURN VALUE...
        GetNext = 1

        ' SETUP POINT ATTRIBUTE
        InsCnt = 0
        AttNam = New List(Of String)(MapDefault.PntAttNam.Split(","c))

        ' STORE BLOCK TABLE RECORD AND TEST NAME...
        ModSpc = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForRead)

        ' LOOP THROUGH EACH ENTITY LOOKING FOR POINTS...
        For Each EntOid As ObjectId In ModSpc
            Dim EntIst As Entity = CType(EntOid.GetObject(OpenMode.ForRead), Entity)
            If TypeOf EntIst Is BlockReference Then
                Dim Insitu As BlockReference = CType(EntIst, BlockReference)
                ' IF WE HAVE ATTRIBUTES ASSOCIATED WITH REFERENCES, SEARCH IT...
                If Insitu.AttributeCollection.Count > 0 Then
                    ' LOOP THROUGH COLLECTION LOOKING...
                    For Each ObjId As ObjectId In Insitu.AttributeCollection
                        Dim CurAtt As AttributeReference = CType(ObjId.GetObject(OpenMode.ForRead), AttributeReference)
                        ' CLng rounds a numeric text with decimals, and the final CInt throws
                        ' OverflowException if the highest number exceeds Integer.MaxValue. With
                        ' no numeric point, the result is 1.
                        If AttNam.Contains(CurAtt.Tag.ToUpper) AndAlso IsNumeric(CurAtt.TextString) Then InsCnt = Math.Max(InsCnt, CLng(CurAtt.TextString))
                    Next
                End If
            End If
        Next

        ' GIVE VALUE, NO LOWER THAN THE NUMBER SET IN THE DRAWING...
        GetNext = CInt(InsCnt + 1)
        Using NxtBuf As ResultBuffer = SupExtDatabase.XRecordGet(SupExtDatabase.ActDbs, "MapWorks", "PntNext")
            If NxtBuf IsNot Nothing Then GetNext = Math.Max(GetNext, CInt(NxtBuf.AsArray()(0).Value))
        End Using
    End Function

    Public Function GetNumbers() As List(Of Integer)
        GetNumbers = New List(Of Integer)

        Dim SlcFlt As SelectionFilter

        Dim EntLst As List(Of TypedValue)

        EntLst = New List(Of TypedValue)
        EntLst.Add(New TypedValue(0, "INSERT"))

        SlcFlt = New SelectionFilter(EntLst.ToArray())

        ' TAKE CARE OF INCLUSIVE WINDOWED AREA...
        Dim ObjRes As PromptSelectionResult = SupExtEditor.ActEdt().SelectAll(SlcFlt)
        If ObjRes.Status = PromptStatus.OK Then
            Dim PntDat As SurveyPoint

            ' LOOP THROUGH EACH OBJECT FILTERING OUT CONFLICTS...
            For Each EntOid As ObjectId In ObjRes.Value.GetObjectIds
                Dim EntVal As Entity = CType(EntOid.GetObject(OpenMode.ForRead), Entity)

                ' CHECK TO SEE IF WE HAVE REFERENCE...
                If TypeOf EntVal Is BlockReference Then
                    ' GET BASE POINT DATA...
                    PntDat = Block2Survey(CType(EntVal, BlockReference))

                    ' CHECK TO SEE IF WE HAVE POINT AS APART OF LIST...
                    If GenStrings.IsValid(PntDat.Point) Then GetNumbers.Add(GenStrings.ToInteger(PntDat.Point))
                End If   ' BLOCK REFERENCE_IF
            Next
        End If

        ' SORT THE LIST...
        GetNumbers.Sort()
    End Function

    Public Function GetPoint(ByVal PntNam As String) As SurveyPoint
        GetPoint = New SurveyPoint

        Dim AttNam As List(Of String)

        Dim Trans As Transaction

        Dim ModSpc As BlockTableRecord
        ' SETUP POINT ATTRIBUTE
        AttNam = New List(Of String)(MapDefault.PntAttNam.Split(","c))

        ' SETUP OBJECT VARIABLES...
        Trans = SupExtDatabase.ActDbs.TransactionManager.TopTransaction

        ' STORE BLOCK TABLE RECORD AND TEST NAME...
        ModSpc = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForRead)

        ' LOOP THROUGH EACH ENTITY LOOKING FOR POINTS...
        For Each EntOid As ObjectId In ModSpc
            Dim EntIst As Entity = CType(EntOid.GetObject(OpenMode.ForRead), Entity)
            If TypeOf EntIst Is BlockReference Then
                Dim Insitu As BlockReference = CType(EntIst, BlockReference)
                ' IF WE HAVE ATTRIBUTES ASSOCIATED WITH REFERENCES, SEARCH IT...
                If Insitu.AttributeCollection.Count > 0 Then
                    ' LOOK AT EACH ATTRIBUTE LOOKING FOR ORIGINAL POINT NAME..
                    ' LOOP THROUGH COLLECTION LOOKING...
                    For Each ObjId As ObjectId In Insitu.AttributeCollection
                        Dim CurAtt As AttributeReference = CType(ObjId.GetObject(OpenMode.ForRead), AttributeReference)

                        ' TEST ATTRIBUTE...
                        If AttNam.Contains(CurAtt.Tag.ToUpper) AndAlso CurAtt.TextString.ToUpper = PntNam.ToUpper Then
                            GetPoint = Block2Survey(Insitu)
                        End If   ' ATTRIBUTE MATCH_IF
                    Next   ' ATTRIBUTE LOOP

                End If   ' REFERENCE ATTRIBUTE_IF

            End If   ' IS BLOCK IF

        Next   ' ENTITY LOOP

    End Function

    Public Function GetSymbols() As Dictionary(Of String, Integer)
        Dim SrtDic As SortedDictionary(Of String, Integer)

        SrtDic = New SortedDictionary(Of String, Integer)
        GetSymbols = New Dictionary(Of String, Integer)

        For Each DefEnt As KeyValuePair(Of String, Integer) In SrtDic
            GetSymbols.Add(DefEnt.Key, DefEnt.Value)
        Next
    End Function

    Public Function Relocate(ByRef SvyPnt As SurveyPoint) As Boolean
        Relocate = False

        ' GET POINT INSERTION AND LAYER...
        If Not SvyPnt.ObjectId.IsErased Then
            Dim PntEnt As Entity = CType(SvyPnt.ObjectId.GetObject(OpenMode.ForRead), Entity)
            Dim PntLay As LayerTableRecord = CType(PntEnt.LayerId.GetObject(OpenMode.ForRead), LayerTableRecord)

            ' SEE IF WE CAN MODIFY...
            If Not PntLay.IsLocked Then
                Using BlkRef As BlockReference = CType(SvyPnt.ObjectId.GetObject(OpenMode.ForWrite), BlockReference)
                    Dim RelVct As Vector3d

                    RelVct = BlkRef.Position.GetVectorTo(SvyPnt.Location)
                    BlkRef.TransformBy(Matrix3d.Displacement(RelVct))

                    Relocate = True
                End Using
            End If   ' IS WRITE ABLE

            PntEnt.Dispose()
        End If

        ' GIVE BACK WHETHER THE POINT WAS MOVED...
        Return Relocate
    End Function

    Public Function Relocate(ByRef PntLst As List(Of SurveyPoint)) As Boolean

        Dim RelFlg As List(Of Boolean)

        RelFlg = New List(Of Boolean)

        For Each SvyPnt As SurveyPoint In PntLst
            RelFlg.Add(Relocate(SvyPnt))
        Next

        Return GenBoolean.AllTrue(RelFlg)
    End Function

    ''' <summary>
    ''' ValPik stays False when the prompt is cancelled or typed text matches no point. Callers must
    ''' test it before using PntLoc or PntOid.
    ''' </summary>
    Public Function SelectPoint(ByVal PmtStr As String, Optional ByVal BasPnt As Point3d = Nothing) As PickPoint

        ' GET POINTS TO WORK WITH...
        Dim PntPmt As PromptPointOptions
        PntPmt = New PromptPointOptions(vbCrLf & PmtStr)
        PntPmt.AllowNone = False
        PntPmt.AllowArbitraryInput = True

        If SupExtPoint3d.IsValid(BasPnt) Then
            PntPmt.BasePoint = BasPnt
            PntPmt.UseBasePoint = True
        End If

        ' ALLOW USER SELECTION...
        Dim PntRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PntPmt)
        ' AllowArbitraryInput returns typed text as a keyword result. The text is matched
        ' case-insensitively against point numbers, so typing a number selects that point.
        If PntRes.Status = PromptStatus.Keyword Then
            If PntRes.StringResult.Length > 0 Then
                ' MATCH STRING INPUT TO POINT NUMBER...
                Dim PntFnd As Boolean = False
                Dim AttNam As List(Of String) = New List(Of String)(MapDefault.PntAttNam.Split(","c))

                ' STORE BLOCK TABLE RECORD AND TEST NAME...
                Dim ModSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForRead)
                For Each EntOid As ObjectId In ModSpc
                    Dim EntIst As Entity = CType(EntOid.GetObject(OpenMode.ForRead), Entity)
                    If TypeOf EntIst Is BlockReference Then
                        Dim Insitu As BlockReference = CType(EntIst, BlockReference)
                        ' IF WE HAVE ATTRIBUTES ASSOCIATED WITH REFERENCES, SEARCH IT...
                        If Insitu.AttributeCollection.Count > 0 Then
                            ' LOOK AT EACH ATTRIBUTE LOOKING FOR ORIGINAL POINT NAME..
                            ' LOOP THROUGH COLLECTION LOOKING...
                            For Each ObjId As ObjectId In Insitu.AttributeCollection
                                Dim CurAtt As AttributeReference = CType(ObjId.GetObject(OpenMode.ForRead), AttributeReference)

                                ' TEST ATTRIBUTE...
                                If AttNam.Contains(CurAtt.Tag) AndAlso CurAtt.TextString.ToUpper = PntRes.StringResult.ToUpper Then
                                    With SelectPoint
                                        .PntNam = PntRes.StringResult
                                        .PntLoc = Insitu.Position
                                        .PntOid = Insitu.ObjectId
                                        .ValPik = True
                                    End With
                                    PntFnd = True
                                    Exit For
                                End If   ' ATTRIBUTE MATCH_IF

                            Next   ' ATTRIBUTE LOOP

                        End If   ' REFERENCE ATTRIBUTE_IF

                    End If   ' IS BLOCK IF

                    ' SEE IF WE SHOULD EXIT AS MATCH WAS FOUND...
                    If PntFnd Then Exit For

                Next
            End If

        ElseIf PntRes.Status = PromptStatus.OK Then
            ' A picked location stands as "<Pick>" unless an existing point lies inside the pick
            ' box, in which case the pick snaps to the nearest such point.
            With SelectPoint
                .PntNam = "<Pick>"
                .PntLoc = PntRes.Value
                .PntOid = ObjectId.Null
                .ValPik = True
            End With
            Dim RelSiz As Double
            RelSiz = SupExtEditor.PickSize(SupExtEditor.ActEdt) * 1

            ' SEE IF WE HAVE POINTS ALREADY NEAR...
            Dim PntMin As Point3d
            Dim PntMax As Point3d
            Dim PntWld As Extents3d

            ' SET POINTS AND GET POINTS IN AREA IF ANY...
            PntMin = New Point3d(PntRes.Value.X - RelSiz, PntRes.Value.Y - RelSiz, 0)
            PntMax = New Point3d(PntRes.Value.X + RelSiz, PntRes.Value.Y + RelSiz, 0)
            PntWld = New Extents3d(PntMin, PntMax)

            Dim CrsPnt As List(Of SurveyPoint) = GetCrossing(PntWld)
            If CrsPnt.Count > 0 Then
                Dim CurDst As Double
                Dim MinDst As Double
                MinDst = Double.MaxValue

                ' LOOP THROUGH POINTS FINDING CLOSEST ONE...
                For Each CurPnt As SurveyPoint In CrsPnt
                    CurDst = SupExtMath.Distance(PntRes.Value, CurPnt.Location, False)
                    If CurDst < MinDst Then
                        ' GRAB DATA...
                        With SelectPoint
                            .PntLoc = CurPnt.Location
                            .PntNam = CurPnt.Point
                            .PntOid = CurPnt.ObjectId
                            .ValPik = True
                        End With
                        MinDst = CurDst
                    End If
                Next
            End If
        End If
    End Function

    Public Function SelectPoints(Optional ByVal SubOpt As String = "") As List(Of SurveyPoint)
        Dim PntSel As List(Of SurveyPoint)

        PntSel = New List(Of SurveyPoint)

        ' MAKE SURE WE HAVE OPTION...
        If SubOpt = "" Then
            Dim KeyOpt As PromptKeywordOptions
            KeyOpt = New PromptKeywordOptions(vbCrLf & "DS> Select Points:")

            ' SETUP KEYWORDS...
            KeyOpt.Keywords.Add("All")
            KeyOpt.Keywords.Add("Drawing")
            KeyOpt.Keywords.Add("Group")
            KeyOpt.Keywords.Add("Numbers")
            KeyOpt.Keywords.Add("Select")

            ' GET KEYWORDS...
            KeyOpt.Keywords.Default = "Drawing"
            Dim KeyRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(KeyOpt)
            If KeyRes.Status = PromptStatus.OK Or KeyRes.Status = PromptStatus.Keyword Then SubOpt = KeyRes.StringResult
        End If

        ' STORE SYSTEM VARIABLE AND THEN TURN OFF PICK STYLE...
        Dim PikHld As Integer
        ' PICKSTYLE 0 turns off group selection, so picking a grouped point selects only that
        ' block. The user's value is restored after the selection finishes.
        PikHld = CInt(Application.GetSystemVariable("PICKSTYLE"))
        Application.SetSystemVariable("PICKSTYLE", 0)

        ' GET AUTOCAD INFO...
        Dim ThisDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        ' LOCK DOCUMENT AND START TRANSACTION...
        Using Trans As Transaction = ThisDb.TransactionManager.StartTransaction()
            ' Only the keywords added above reach a Case. A cancelled prompt leaves SubOpt empty,
            ' and the method then returns an empty list.
            Select Case SubOpt
                Case "All"
                    ' SETUP ATTRIBUTE NAMES...
                    Dim AttNam As List(Of String) = New List(Of String)(MapDefault.PntAttNam.Split(","c))

                    ' STORE BLOCK TABLE RECORD AND TEST NAME...
                    ' LOOP THROUGH EACH ENTITY LOOKING FOR POINTS...
                    For Each EntOid As ObjectId In SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForRead)
                        Dim EntIst As Entity = CType(EntOid.GetObject(OpenMode.ForRead), Entity)
                        If TypeOf EntIst Is BlockReference Then
                            Dim Insitu As BlockReference = CType(EntIst, BlockReference)

                            ' IF WE HAVE ATTRIBUTES ASSOCIATED WITH REFERENCES, SEARCH IT...
                            If Insitu.AttributeCollection.Count > 0 Then
                                ' LOOP THROUGH COLLECTION LOOKING...
                                For Each ObjId As ObjectId In Insitu.AttributeCollection
                                    Dim CurAtt As AttributeReference = CType(ObjId.GetObject(OpenMode.ForRead), AttributeReference)
                                    If AttNam.Contains(CurAtt.Tag) Then
                                        PntSel.Add(Block2Survey(Insitu))
                                        Exit For
                                    End If   'ATTRIBUTE MATCH
                                Next
                            End If ' IF ATTRIBUTE COLLECTION NOT EMPTY...
                        End If ' BLOCK REFERENCE CHECK
                    Next ' LOOP
                Case "Drawing"
                    ' LOOP THROUGH EACH VISIBLE ENTITY BUILDING LIST
                    ' OF KNOWN POINTS IF ANY...
                    Dim SlcFlt As SelectionFilter
                    Dim EntLst As List(Of TypedValue)

                    EntLst = New List(Of TypedValue)
                    EntLst.Add(New TypedValue(0, "INSERT"))

                    SlcFlt = New SelectionFilter(EntLst.ToArray())

                    ' TAKE CARE OF INCLUSIVE WINDOWED AREA...
                    Dim ObjRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SlcFlt)
                    If ObjRes.Status = PromptStatus.OK Then
                        Dim PntDat As SurveyPoint
                        For Each ObjId As ObjectId In ObjRes.Value.GetObjectIds
                            ' The INSERT filter guarantees that every selected id is a block
                            ' reference. Blocks without a point number give an invalid SurveyPoint
                            ' and are dropped.
                            Dim UseEnt As BlockReference = CType(Trans.GetObject(ObjId, OpenMode.ForRead), BlockReference)
                            PntDat = Block2Survey(UseEnt)
                            If PntDat.IsValid Then PntSel.Add(PntDat)
                        Next
                    End If   ' GET SELECTION IF
                Case "Group"
                    Dim GrpPmt As PromptStringOptions
                    GrpPmt = New PromptStringOptions(vbCrLf & "DS> Group Name:")
                    GrpPmt.AllowSpaces = True

                    ' GET GROUP STR...
                    Dim GrpRes As PromptResult = SupExtEditor.ActEdt.GetString(GrpPmt)
                    If GrpRes.Status = PromptStatus.OK Then
                        ' MAKE SURE GROUP EXISTS...
                        If GenStrings.Contains(GroupNames(), GrpRes.StringResult, True) Then
                            PntSel = GetGroup(GrpRes.StringResult)
                        End If
                    End If
                Case "Numbers"
                    ' GET BEGIN NUMBER...
                    Dim NumRes As PromptIntegerResult
                    Dim BegNum As PromptIntegerOptions
                    BegNum = New PromptIntegerOptions(vbCrLf & "DS> Begin Number:")
                    ' Both ends of the number range must be positive integers. Only attributes
                    ' whose text is numeric are compared against the range.
                    CType(BegNum, PromptNumericalOptions).AllowZero = False
                    CType(BegNum, PromptNumericalOptions).AllowNegative = False

                    NumRes = SupExtEditor.ActEdt.GetInteger(BegNum)

                    If NumRes.Status = PromptStatus.OK Then
                        ' GET ENDING NUMBER...
                        Dim NumEnd As PromptIntegerOptions
                        Dim EndRes As PromptIntegerResult

                        NumEnd = New PromptIntegerOptions(vbCrLf & "DS> Ending Number:")
                        CType(NumEnd, PromptNumericalOptions).AllowZero = False
                        CType(NumEnd, PromptNumericalOptions).AllowNegative = False

                        EndRes = SupExtEditor.ActEdt.GetInteger(NumEnd)
                        If EndRes.Status = PromptStatus.OK Then
                            ' SETUP ATTRIBUTE NAMES...
                            Dim AttNam As List(Of String) = New List(Of String)(MapDefault.PntAttNam.Split(","c))

                            ' STORE BLOCK TABLE RECORD AND TEST NAME...
                            ' LOOP THROUGH EACH ENTITY LOOKING FOR POINTS...
                            For Each EntOid As ObjectId In SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForRead)
                                Dim EntIst As Entity = CType(EntOid.GetObject(OpenMode.ForRead), Entity)
                                If TypeOf EntIst Is BlockReference Then
                                    Dim Insitu As BlockReference = CType(EntIst, BlockReference)

                                    ' IF WE HAVE ATTRIBUTES ASSOCIATED WITH REFERENCES, SEARCH IT...
                                    If Insitu.AttributeCollection.Count > 0 Then
                                        ' LOOP THROUGH COLLECTION LOOKING...
                                        For Each ObjId As ObjectId In Insitu.AttributeCollection
                                            Dim CurAtt As AttributeReference = CType(ObjId.GetObject(OpenMode.ForRead), AttributeReference)
                                            If AttNam.Contains(CurAtt.Tag) AndAlso IsNumeric(CurAtt.TextString) Then
                                                If GenInteger.Between(GenStrings.ToInteger(CurAtt.TextString), NumRes.Value, EndRes.Value) Then
                                                    PntSel.Add(Block2Survey(Insitu))
                                                    Exit For
                                                End If
                                            End If ' ATTRIBUTE MATCH
                                        Next
                                    End If ' IF ATTRIBUTE COLLECTION NOT EMPTY...
                                End If ' BLOCK REFERENCE CHECK
                            Next ' LOOP
                        End If   ' end point check if
                    End If   ' begin point check if
                Case "Select"
                    ' SETUP FOR GROUP SELECTION...
                    Dim GrpStr As String
                    Dim GrpLst As List(Of String)
                    Dim GrpHsh As Dictionary(Of String, String)

                    GrpStr = ""
                    GrpLst = GroupNames()

                    ' SEE IF WE HAVE 1 GROUP...
                    If GrpLst.Count = 1 Then
                        ' GroupNames always holds "_All Points", so a count of 1 means no stored
                        ' groups exist, and the whole drawing is used.
                        GrpStr = GrpLst(0)
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Only one group found, selection automatic !", True)
                    Else
                        ' BUILD HASH TABLE OF DESCRIPTION WITH NAME...
                        GrpHsh = New Dictionary(Of String, String)
                        For Each GrpNam As String In GroupNames()
                            If Not GrpHsh.ContainsKey(GrpNam) Then GrpHsh.Add(GrpNam, GroupDescGet(GrpNam))
                        Next
                        ' Each group name maps to its description, and the first occurrence of a
                        ' name is kept.
                        GrpStr = AppSupport.SelectItem("Select Group", GrpHsh, False)
                    End If

                    If GenStrings.IsValid(GrpStr) Then
                        PntSel = GetGroup(GrpStr)
                    End If   ' VALID GROUP NAME IF
            End Select

        End Using   ' ACTIVE DRAWING AND TRANSACTION USING

        ' RESTORE PICK STYLE...
        Application.SetSystemVariable("PICKSTYLE", PikHld)

        ' SORT THE LIST...
        PntSel.Sort(AddressOf SvyPntComp)

        ' GIVE THE SORTED LIST...
        Return PntSel

    End Function

    Public Sub SetLabelParm(ByVal SvyPnt As SurveyPoint, ByVal NewLoc As Point3d, ByVal NewRot As Double)

    End Sub

    Public Sub SetNext(ByVal SetVal As Integer)
        Using NxtBuf As New ResultBuffer(New TypedValue(1071, SetVal))
            SupExtDatabase.XRecordSet(SupExtDatabase.ActDbs, "MapWorks", "PntNext", NxtBuf)
        End Using
    End Sub

    Public Sub SetElevation(ByRef SvyPnt As SurveyPoint, ByVal NewElv As Double)
        Dim InsBlk As BlockReference
        Dim RelVct As Vector3d
        Dim OldElv As Double

        ' ESTABLISH POINT ATTRIBUTE EXTRACTION...
        Dim TxtOid As ObjectId
        Dim TxtRef As AttributeReference

        ' GET INSERT OBJECT AND ADJUST ELEVATION OF INSERTION...
        InsBlk = CType(SvyPnt.ObjectId.GetObject(OpenMode.ForWrite), BlockReference)
        ' Only Z changes, by the difference between the new and old elevation. For example, Z 100
        ' with NewElv 102.5 moves the block up by 2.5. Attributes follow, and any field-based
        ' attribute is refreshed afterwards.
        OldElv = InsBlk.Position.Z
        RelVct = New Vector3d(0, 0, NewElv - OldElv)
        InsBlk.TransformBy(Matrix3d.Displacement(RelVct))

        ' LOOP THROUGH ATTRIBUTES LOOKING FOR ELEVATION ATTRIBUTE...
        For Each TxtOid In InsBlk.AttributeCollection

            ' GRAB OBJECT BY ITS OBJECT ID...
            TxtRef = CType(TxtOid.GetObject(OpenMode.ForWrite), AttributeReference)

            ' UPDATE ANY FIELDS...
            If TxtRef.HasFields Then
                ' Need to run a field update here...
                SupExtAttributeRef.FieldUpdate(TxtRef, InsBlk.ObjectId)
            End If
        Next

    End Sub

    Public Sub SetRotation(ByVal SvyPnt As SurveyPoint, ByVal NewRot As Double)
        Dim InsBlk As BlockReference
        Dim RelAgl As Double
        Dim UpVctr As Vector3d
        UpVctr = New Vector3d(0, 0, 1)

        InsBlk = CType(SvyPnt.ObjectId.GetObject(OpenMode.ForWrite), BlockReference)
        ' NewRot is an absolute angle in radians. The block is turned by the difference about its
        ' insertion point, so calling this twice with the same value changes nothing the second
        ' time.
        RelAgl = NewRot - InsBlk.Rotation
        InsBlk.TransformBy(Matrix3d.Rotation(RelAgl, UpVctr, InsBlk.Position))
    End Sub

    Public Function SetScale(ByRef PntLst As List(Of SurveyPoint), ByVal NewScl As Double) As Boolean

        Dim DidScl As Boolean
        Dim InsBlk As BlockReference

        Dim RelScl As Double
        DidScl = False

        For Each SvyPnt As SurveyPoint In PntLst
            InsBlk = CType(SvyPnt.ObjectId.GetObject(OpenMode.ForWrite), BlockReference)
            ' The factor is relative to the current average scale. For example, average 2 and
            ' NewScl 3 scale by 1.5, leaving the block at 3.
            RelScl = NewScl / SupExtScale3d.Average(InsBlk.ScaleFactors)
            InsBlk.TransformBy(Matrix3d.Scaling(RelScl, InsBlk.Position))

        Next

        Return True
    End Function

    Public Sub Update(ByVal SvyPnt As SurveyPoint)
        Dim InsBlk As BlockReference
        Dim ElvLst As List(Of String)
        Dim DesLst As List(Of String)
        Dim ValLst As List(Of String)

        Dim RelVct As Vector3d

        ' ESTABLISH POINT ATTRIBUTE EXTRACTION...
        Dim TagOid As ObjectId
        Dim TxtRef As AttributeReference

        ' OPEN ENTITY AND LOOP THROUGH ATTRIBUTES UPDATING VALUES...
        InsBlk = CType(SvyPnt.ObjectId.GetObject(OpenMode.ForWrite), BlockReference)

        ' SETUP ATTRIBUTE LISTS...
        ValLst = New List(Of String)(MapDefault.PntAttNam.Split(","c))
        DesLst = New List(Of String)(MapDefault.PntAttDes.Split(","c))
        ElvLst = New List(Of String)(MapDefault.PntAttElv.Split(","c))

        ' SET THE LOCATION OF THE BLOCK...
        RelVct = InsBlk.Position.GetVectorTo(SvyPnt.Location)
        ' The block is moved to SvyPnt.Location. The number and description attributes are
        ' rewritten, and the elevation attribute text is left as it is.
        InsBlk.TransformBy(Matrix3d.Displacement(RelVct))

        ' LOOP THROUGH ATTRIBUTES ASSIGNING VALUE ACCORDINGLY...
        For Each TagOid In InsBlk.AttributeCollection

            ' GRAB OBJECT BY ITS OBJECT ID...
            TxtRef = CType(TagOid.GetObject(OpenMode.ForWrite), AttributeReference)

            'Comparison with default database atrribute lists...
            If ValLst.Contains(TxtRef.Tag.ToUpper) Then
                TxtRef.TextString = SvyPnt.Point
            ElseIf DesLst.Contains(TxtRef.Tag.ToUpper) Then
                TxtRef.TextString = SvyPnt.RawDescription
            End If
        Next

        ' ADD XDATA TO POINT IF NEEDED...
        If Not SvyPnt.Extended Is Nothing AndAlso SvyPnt.Extended.Count > 0 Then
            SupExtEntity.SetExtended(InsBlk, SvyPnt.Extended, "DSMW_XDATA")
        End If

        ' UPDATE THE ENTITY FOR DISPLAY PURPOSES...
        SupExtEntity.Update(InsBlk)
    End Sub

    Public Function Update(ByRef PntLst As List(Of SurveyPoint)) As Boolean

        Update = True

        For Each SvyPnt As SurveyPoint In PntLst
            Update(SvyPnt)
        Next
    End Function

    Public Function AutoFormatRead(ByRef UseDic As Dictionary(Of String, PointFormat), ByVal FilNam As String) As Boolean

        AutoFormatRead = False

        ' A missing file returns False and leaves UseDic untouched. Otherwise UseDic is cleared
        ' before reading.
        If IO.File.Exists(FilNam) Then
            ' CLEAR EXISTING DICTIONARY...
            UseDic.Clear()

            ' The broken-bar separator depends on the system ANSI code page. AutoFormatWrite uses
            ' the same encoding, so files round-trip on the same machine settings.
            Using MyRead As New StreamReader(FilNam, System.Text.Encoding.Default)
                ' PUT 1ST 2 LINES OF CODE AS CAN'T CHANGE...
                Dim CtlLin As String = MyRead.ReadLine()
                ' The first two lines are header text (title and version) and are read and
                ' discarded.
                Dim VerLin As String = MyRead.ReadLine()

                ' LOOK AT EACH ADDITIONAL LINE READER...
                Do While MyRead.Peek() >= 0
                    ' READ IN LINE...
                    Dim AutLin As String = MyRead.ReadLine

                    ' SPLIT LINE INTO GROUPS...
                    Dim AutPrt As List(Of String) = New List(Of String)(AutLin.Split("¦"c))

                    ' SEE IF WE ALREADY HAVE IT....
                    Dim AutFmt As PointFormat

                    If Not AutDic.ContainsKey(AutPrt(0)) Then
                        ' FILL IN OTHER VALUES...
                        AutFmt = New PointFormat
                        ' Each data line needs nine ¦-separated fields, in this order: key,
                        ' visibility, insert layer, insert color, point layer, elevation layer,
                        ' description layer, scale, rotation. Scale comes before rotation,
                        ' matching AutoFormatWrite. A line with fewer fields throws
                        ' ArgumentOutOfRangeException.
                        AutFmt.VisSta = AutPrt.Item(1)
                        AutFmt.InsLay = AutPrt.Item(2)
                        AutFmt.InsCol = AutPrt.Item(3)
                        AutFmt.PntLay = AutPrt.Item(4)
                        AutFmt.ElvLay = AutPrt.Item(5)
                        AutFmt.DesLay = AutPrt.Item(6)
                        ' CDbl parses with the current culture, as does the ToString used by the
                        ' writer. A file written under a comma-decimal culture reads back
                        ' correctly only under the same culture.
                        AutFmt.SclFac = CDbl(AutPrt.Item(7))
                        AutFmt.RotAng = CDbl(AutPrt.Item(8))
                        UseDic.Add(AutPrt(0), AutFmt)
                    End If
                Loop
                MyRead.Close()

                ' MORE INFORMATION TO MyRead...
                AutoFormatRead = True
            End Using
        End If   ' file exists if
    End Function

    Public Function AutoFormatWrite(ByVal UseDic As Dictionary(Of String, PointFormat), ByVal FilNam As String) As Boolean

        AutoFormatWrite = False

        ' Append is False, so an existing file is overwritten. The two header lines match the two
        ' lines AutoFormatRead skips.
        Using MyWrite As New StreamWriter(FilNam, False, System.Text.Encoding.Default)

            ' WRITE HEADER INFORMATION...
            MyWrite.WriteLine("Auto Format Table")
            MyWrite.WriteLine("1.0")

            ' LOOP THROUGH COLLECTION OF HASH WRITING TO LINE....
            ' LOOP THROUGH EACH RECORD WRITING TO FILE...
            For Each DesStr As KeyValuePair(Of String, PointFormat) In UseDic
                MyWrite.Write(DesStr.Key)
                MyWrite.Write("¦") : MyWrite.Write(DesStr.Value.VisSta)
                MyWrite.Write("¦") : MyWrite.Write(DesStr.Value.InsLay)
                MyWrite.Write("¦") : MyWrite.Write(DesStr.Value.InsCol)
                MyWrite.Write("¦") : MyWrite.Write(DesStr.Value.PntLay)
                MyWrite.Write("¦") : MyWrite.Write(DesStr.Value.ElvLay)
                MyWrite.Write("¦") : MyWrite.Write(DesStr.Value.DesLay)
                MyWrite.Write("¦") : MyWrite.Write(DesStr.Value.SclFac.ToString)
                MyWrite.Write("¦") : MyWrite.Write(DesStr.Value.RotAng.ToString)
                MyWrite.WriteLine()
            Next

            MyWrite.Close()

            ' GIVE BACK VALID...
            AutoFormatWrite = True
        End Using
    End Function

    Public Function FullDescParse(ByVal RawDes As String) As String
        ' DEFAULTS TO NOT REPLACING...
        FullDescParse = RawDes

        ' CHECK TO SEE IF WE HAVE DICTIONARY...
        If DesDic.Count > 0 Then
            ' LOOK FOR REPLACEMENT OF SPECIAL CHARACTER DESCRIPTION...
            Dim NewDsc As String
            NewDsc = RawDes

            ' SEE IF WE ARE WORKING WITH REGULAR EXPRESSIONS...
            If Not DesReg Then
                ' WORKING WITH STRING EXPRESSIONS...
                For Each KeyStr As KeyValuePair(Of String, String) In DesDic
                    ' Replacements run in dictionary order, each applied to the result of the
                    ' previous one, and plain Replace is case-sensitive. For example, {"TC" → "TOP
                    ' CURB"} turns "TC 5" into "TOP CURB 5", but leaves "tc 5" unchanged.
                    NewDsc = NewDsc.Replace(KeyStr.Key, KeyStr.Value)
                Next
            Else
                ' LOOP WITH EACH PROPERTY...
                For Each KeyStr As KeyValuePair(Of String, String) In DesDic
                    ' In this mode keys are regular expressions matched without regard to case, so
                    ' characters such as "." or "*" in a key act as pattern symbols.
                    NewDsc = System.Text.RegularExpressions.Regex.Replace(NewDsc, KeyStr.Key, KeyStr.Value, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                Next
            End If

            ' GIVE BACK NEW VALUE...
            FullDescParse = NewDsc
        End If   ' DICTIONARY HAS ENTRIES IF
    End Function

    Public Function FullDescRead(ByRef UseDic As Dictionary(Of String, String), ByVal FilNam As String) As Boolean
        FullDescRead = False

        If IO.File.Exists(FilNam) Then
            ' CLEAR EXISTING DICTIONARY...
            UseDic.Clear()

            Using MyRead As New System.IO.StreamReader(FilNam, System.Text.Encoding.Default)
                ' PUT 1ST 2 LINES OF CODE AS CAN'T CHANGE...
                Dim CtlLin As String = MyRead.ReadLine()
                Dim VerLin As String = MyRead.ReadLine()

                ' LOOK AT EACH ADDITIONAL LINE READER...
                Do While MyRead.Peek() >= 0
                    ' READ IN LINE...
                    Dim DesLin As String = MyRead.ReadLine

                    ' SPLIT LINE INTO GROUPS...
                    Dim DesPrt As List(Of String) = New List(Of String)(DesLin.Split("|"c))

                    ' SEE IF WE ALREADY HAVE IT....
                    If Not UseDic.ContainsKey(DesPrt(0)) Then
                        ' Only the text between the first and second "|" is kept as the
                        ' replacement. A line without "|" throws. The first occurrence of a key
                        ' wins.
                        UseDic.Add(DesPrt(0), DesPrt(1))
                    End If
                Loop
                MyRead.Close()

                ' MORE INFORMATION TO MyRead...
                FullDescRead = True
            End Using
        End If   ' file exists if
    End Function

    Public Function FullDescWrite(ByVal UseDic As Dictionary(Of String, String), ByVal FilNam As String) As Boolean

        FullDescWrite = False

        Using MyWrite As New StreamWriter(FilNam, False, System.Text.Encoding.Default)

            ' WRITE HEADER INFORMATION...
            MyWrite.WriteLine("Description Replacement Table")
            MyWrite.WriteLine("-----------------------------")

            ' LOOP THROUGH COLLECTION OF HASH WRITING TO LINE....
            ' LOOP THROUGH EACH RECORD WRITING TO FILE...
            For Each DesStr As KeyValuePair(Of String, String) In UseDic
                ' Keys and values are joined with "|", so a value containing "|" is cut short when
                ' read back.
                MyWrite.WriteLine(DesStr.Key & "|" & DesStr.Value)
            Next

            MyWrite.Close()

            ' GIVE BACK VALID...
            FullDescWrite = True
        End Using
    End Function

    Public Function GroupAdd(ByVal GrpNam As String) As Boolean

        ' DEFAULT TO NO ADDITION...
        GroupAdd = False

        If GrpNam <> "_All Points" Then
            Dim SymDic As String = "DSPG_" & GrpNam
            Dim Trans As Transaction
            Trans = SupExtDatabase.ActDbs.TransactionManager.TopTransaction

            Dim SymGrp As DBDictionary
            SymGrp = CType(SupExtDatabase.ActDbs().GroupDictionaryId.GetObject(OpenMode.ForWrite), DBDictionary)

            If Not SymGrp.Contains(SymDic) Then
                ' The new group is selectable and has an empty description. An existing group of
                ' the same name is left unchanged, and the method returns False.
                Using AppGrp As New Group("", True)
                    SymGrp.SetAt(SymDic, AppGrp)
                    Trans.AddNewlyCreatedDBObject(AppGrp, True)

                    ' VALID NAME ADDED...
                    GroupAdd = True
                End Using
            End If
        End If
    End Function

    Public Function GroupCopy(ByVal SrcNam As String, ByVal NewNam As String) As Boolean
        ' DEFAULT TO NOT COPIED...
        GroupCopy = False

        ' FORMAT NAMES...
        Dim SrcDic As String = "DSPG_" & SrcNam
        Dim NewDic As String = "DSPG_" & NewNam

        ' GET TRANSACTION AND GROUP DICTIONARY...
        Dim Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
        Dim SymGrp As DBDictionary = CType(SupExtDatabase.ActDbs().GroupDictionaryId.GetObject(OpenMode.ForWrite), DBDictionary)

        ' MAKE SURE SOURCE EXISTS AND DESTINATION DOES NOT...
        If SymGrp.Contains(SrcDic) AndAlso Not SymGrp.Contains(NewDic) Then
            Dim SrcGrp As Group = CType(SymGrp(SrcDic).GetObject(OpenMode.ForWrite), Group)
            ' The copy keeps the source description and selectability, and it references the same
            ' entities. Those entities then belong to both groups.
            Using NewGrp As New Group(SrcGrp.Description, SrcGrp.Selectable)
                ' ADD AND COPY THE GROUP...
                SymGrp.SetAt(NewDic, NewGrp)
                Trans.AddNewlyCreatedDBObject(NewGrp, True)

                ' LOOP THROUGH AND ADD IDS...
                Dim EntOid As ObjectId
                For Each EntOid In SrcGrp.GetAllEntityIds
                    NewGrp.Append(EntOid)
                Next

                ' SUCCESS...
                GroupCopy = True
            End Using
        End If   ' SOURCE EXISTS & DESTINATION DOESN'T IF
    End Function

    Public Function GroupDelete(ByVal GrpNam As String) As Boolean

        ' DEFAULT TO NO DELETION...
        GroupDelete = False

        ' MAKE SURE WE CAN DELETE GROUP...
        If GrpNam <> "_All Points" Then
            Dim SymDic As String = "DSPG_" & GrpNam

            Dim Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
            Dim SymGrp As DBDictionary = CType(Trans.GetObject(SupExtDatabase.ActDbs.GroupDictionaryId, OpenMode.ForWrite), DBDictionary)

            If SymGrp.Contains(SymDic) Then
                ' GET SYMBOL GROUP AND ERASE IT...
                Dim AppGrp As Group = CType(Trans.GetObject(CType(SymGrp(SymDic), ObjectId), OpenMode.ForWrite), Group)
                ' Erasing the group removes only the group; its member entities stay in the
                ' drawing.
                AppGrp.Erase()
                GroupDelete = True
            End If
        End If
    End Function

    Public Function GroupDescGet(ByVal GrpNam As String) As String
        GroupDescGet = ""

        If GrpNam <> "_All Points" Then
            Dim SymDic As String = "DSPG_" & GrpNam

            Dim Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
            Dim SymGrp As DBDictionary = CType(Trans.GetObject(SupExtDatabase.ActDbs.GroupDictionaryId, OpenMode.ForRead), DBDictionary)

            If SymGrp.Contains(SymDic) Then
                ' GET SYMBOL GROUP AND ITS DESCRIPTION...
                Dim AppGrp As Group = CType(Trans.GetObject(CType(SymGrp(SymDic), ObjectId), OpenMode.ForRead), Group)
                GroupDescGet = AppGrp.Description
            End If
        End If
    End Function

    Public Sub GroupDescSet(ByVal GrpNam As String, ByVal NewDes As String)
        If GrpNam <> "_All Points" Then
            Dim SymDic As String = "DSPG_" & GrpNam

            Dim Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
            Dim SymGrp As DBDictionary = CType(Trans.GetObject(SupExtDatabase.ActDbs.GroupDictionaryId, OpenMode.ForRead), DBDictionary)

            If SymGrp.Contains(SymDic) Then
                ' GET SYMBOL GROUP AND SET ITS DESCRIPTION...
                Dim AppGrp As Group = CType(Trans.GetObject(CType(SymGrp(SymDic), ObjectId), OpenMode.ForWrite), Group)
                AppGrp.Description = NewDes
            End If
        End If
    End Sub

    Public Function GroupMakeTemp() As Boolean
        GroupMakeTemp = False

        ' ALLOW USER TO SELECT OBJECTS...
        Dim SlcFlt As SelectionFilter
        Dim EntLst As List(Of TypedValue)
        EntLst = New List(Of TypedValue)
        EntLst.Add(New TypedValue(0, "INSERT"))

        SlcFlt = New SelectionFilter(EntLst.ToArray)

        ' GET SELECTION SET FROM CURRENT DRAWING...
        Dim ObjRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SlcFlt)
        If ObjRes.Status = PromptStatus.OK Then
            ' SETUP DICTIONARY...
            Dim SymDic As String = "DSPG_" & PntGrpTmp
            Dim Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
            Dim SymGrp As DBDictionary = CType(SupExtDatabase.ActDbs().GroupDictionaryId.GetObject(OpenMode.ForWrite), DBDictionary)

            Using SymGrp
                ' SEE IF WE NEED TO MAKE GROUP...
                If Not SymGrp.Contains(SymDic) Then
                    ' ADD NEW GROUP TO DATABASE...
                    Using AppGrp As New Group("", True)
                        ' ADD GROUP...
                        SymGrp.SetAt(SymDic, AppGrp)

                        ' NOTIFY TRANSACTION...
                        Trans.AddNewlyCreatedDBObject(AppGrp, True)

                        ' POPULATE GROUP...
                        AppGrp.Append(New ObjectIdCollection(ObjRes.Value.GetObjectIds))

                        ' SUCCESSFUL OPERATION...
                        GroupMakeTemp = True
                    End Using
                Else
                    ' LOOP THROUGH AND DELETE UNWANTED ENTRIES...
                    Using AppGrp As Group = CType(CType(SymGrp(SymDic), ObjectId).GetObject(OpenMode.ForWrite), Group)

                        ' GET ALL OBJECT IDS TO DELETE THEM...
                        Dim LasIds() As ObjectId = AppGrp.GetAllEntityIds
                        ' The temporary group is reused, and its old members are removed so it
                        ' holds exactly the new selection.
                        If LasIds.Length > 0 Then
                            AppGrp.Remove(New ObjectIdCollection(LasIds))
                        End If

                        ' ADD NEW SELECTION TO GROUP...
                        AppGrp.Append(New ObjectIdCollection(ObjRes.Value.GetObjectIds))

                        ' SUCCESSFUL OPERATION...
                        GroupMakeTemp = True
                    End Using
                End If
            End Using
        End If
    End Function

    Public Function GroupNames() As List(Of String)
        ' DEFAULT TO NUTHIN...
        GroupNames = New List(Of String)

        ' STARTING GROUPS...
        GroupNames.Add("_All Points")

        ' SETUP TO SEARCH DICTIONARY OF GROUPS...
        Using SymGrp As DBDictionary = CType(SupExtDatabase.ActDbs.GroupDictionaryId.GetObject(OpenMode.ForRead), DBDictionary)
            ' LOOP THROUGH GROUPS LOOKING...
            For Each SymEnt As DictionaryEntry In SymGrp
                ' Each entry in the group dictionary is opened as a Group.
                Using AppGrp As Group = CType(SymEnt.Value.GetObject(OpenMode.ForRead), Group)
                    Dim SymNam As String = AppGrp.Name
                    ' The "DSPG_" prefix is five characters, so Substring(5) gives the user-facing
                    ' name. Dictionary entries without the prefix are not point groups and are
                    ' skipped.
                    If SymNam.ToUpper.StartsWith("DSPG_") AndAlso Not GroupNames.Contains(SymNam.Substring(5)) Then GroupNames.Add(SymNam.Substring(5))
                End Using
            Next
        End Using

        ' SORT AND GIVE BACK LIST OF SYMBOLS...
        GroupNames.Sort()
    End Function

    Public Function GroupObjectIds(ByVal GrpNam As String) As List(Of ObjectId)
        GroupObjectIds = New List(Of ObjectId)

        ' SETUP DICTIONARY...
        Dim SymDic As String = "DSPG_" & GrpNam
        Dim SymGrp As DBDictionary = CType(SupExtDatabase.ActDbs().GroupDictionaryId.GetObject(OpenMode.ForRead), DBDictionary)

        If SymGrp.Contains(SymDic) Then
            Dim AppGrp As Group = CType(SymGrp(SymDic).GetObject(OpenMode.ForRead), Group)
            ' Returns an empty list when the group does not exist, including for "_All Points".
            GroupObjectIds.AddRange(AppGrp.GetAllEntityIds)
        End If
    End Function

    Public Sub GroupPointsAdd(ByVal GrpNam As String, ByVal PntLst As List(Of String))
        If GrpNam <> "_All Points" Then
            If PntLst.Count > 0 Then
                ' SETUP OBJECT VARIABLES...
                Dim SymDic As String = "DSPG_" & GrpNam
                Dim Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction

                Dim AppDat As Database = Application.DocumentManager.MdiActiveDocument.Database

                Dim SymGrp As DBDictionary = CType(Trans.GetObject(AppDat.GroupDictionaryId, OpenMode.ForRead), DBDictionary)
                If SymGrp.Contains(SymDic) Then
                    Dim AppGrp As Group = CType(Trans.GetObject(CType(SymGrp(SymDic), ObjectId), OpenMode.ForWrite), Group)

                    ' LOOK FOR MATCHING POINT ATTRIBUTE NUMBER...
                    Dim BlkTbl As BlockTable = CType(AppDat.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
                    Dim MdlSpc As BlockTableRecord = CType(Trans.GetObject(CType(BlkTbl, SymbolTable)(BlockTableRecord.ModelSpace), OpenMode.ForRead, False), BlockTableRecord)

                    Dim AttNam As List(Of String) = New List(Of String)(MapDefault.PntAttNam.Split(","c))

                    ' LOOP THROUGH POINTS ADDING TO GROUP EVERY POINT IN LIST...
                    ' LOOP THROUGH EACH POINT...
                    Dim TxtCmp As String
                    Dim GrpIds As ObjectIdCollection = New ObjectIdCollection

                    For Each EntOid As ObjectId In MdlSpc
                        Dim ModEnt As Entity = CType(Trans.GetObject(EntOid, OpenMode.ForRead), Entity)
                        ' IF WE HAVE BLOCK REFERENCE LOOP THROUGH ATTRIBUTES LOOKING FOR POINT NUMBER...
                        If TypeOf ModEnt Is BlockReference Then
                            Dim InsBlk As BlockReference = CType(ModEnt, BlockReference)

                            ' CHECK TO SEE IF WE HAVE ANY ATTRIBUTES ATTACHED...
                            If InsBlk.AttributeCollection.Count > 0 Then
                                ' LOOP THROUGH EACH ATTRIBUTE CHECKING TO SEE IF WE HAVE MATCH...
                                TxtCmp = ""
                                Dim AttCol As AttributeCollection = InsBlk.AttributeCollection
                                For Each AttOid As ObjectId In AttCol
                                    ' GET REFERENCE STRUCTURE...
                                    Dim CurAtt As AttributeReference = CType(AttOid.GetObject(OpenMode.ForWrite), AttributeReference)

                                    ' SEE IF WE HAVE POINT NUMBER ATTRIBUTE...
                                    If AttNam.Contains(CurAtt.Tag) Then
                                        TxtCmp = CurAtt.TextString

                                        ' SEE IF WE HAVE AN OID MATCH ADD TO LIST...
                                        If PntLst.Contains(TxtCmp) Then GrpIds.Add(EntOid)
                                    End If
                                Next   ' ATTRIBUTE COLLECTION LOOP
                            End If   ' VALID REFERENCE
                        End If   ' REFERENCE CHECK
                    Next   ' OBJECT ID AS SORTED LIST LOOP
                    ' Entities are added to the current members; nothing already in the group is
                    ' removed. A missing group means nothing happens.
                    AppGrp.Append(GrpIds)
                End If   ' SYMBOL GROUP CONTAINS IF
            End If   ' POINT LIST COUNT IF
        End If   ' GROUP NAME IF
    End Sub

    Public Sub GroupPointsDelete(ByVal GrpNam As String, ByVal PntLst As List(Of String))
        If GrpNam <> "_All Points" Then
            If PntLst.Count > 0 Then
                ' NAMS...
                Dim SymDic As String = "DSPG_" & GrpNam

                ' SETUP ATTRIBUTE NAMES...
                Dim AttNam As List(Of String) = New List(Of String)(MapDefault.PntAttNam.Split(","c))

                Dim Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction

                ' FIRST GET GROUP AND DATABASE...
                Dim AppDat As Database = Application.DocumentManager.MdiActiveDocument.Database
                Dim SymGrp As DBDictionary = CType(Trans.GetObject(AppDat.GroupDictionaryId, OpenMode.ForRead), DBDictionary)
                If SymGrp.Contains(SymDic) Then
                    Dim AppGrp As Group = CType(Trans.GetObject(CType(SymGrp(SymDic), ObjectId), OpenMode.ForWrite), Group)

                    ' GET EXISTING GROUP LIST...
                    Dim ExiList() As ObjectId = AppGrp.GetAllEntityIds
                    If ExiList.Length > 0 Then
                        ' LOOP THROUGH LIST GATHERING VALUES...
                        Dim ExiPnts As ObjectIdCollection = New ObjectIdCollection
                        For Each ExiEnt As ObjectId In ExiList

                            ' GET SURVEY POINT INFORMATION FROM BLOCK IF ANY AND IF FOUND...
                            Dim SrvPnt As Entity = CType(Trans.GetObject(ExiEnt, OpenMode.ForRead), Entity)

                            ' IF WE HAVE BLOCK REFERENCE LOOP THROUGH ATTRIBUTES LOOKING FOR POINT NUMBER...
                            If TypeOf SrvPnt Is BlockReference Then
                                Dim InsBlk As BlockReference = CType(SrvPnt, BlockReference)

                                ' CHECK TO SEE IF WE HAVE ANY ATTRIBUTES ATTACHED...
                                If InsBlk.AttributeCollection.Count > 0 Then
                                    ' LOOP THROUGH EACH ATTRIBUTE CHECKING TO SEE IF WE HAVE MATCH...
                                    Dim AttDef As AttributeCollection = InsBlk.AttributeCollection
                                    For Each AttOid As ObjectId In AttDef
                                        ' GET REFERENCE STRUCTURE...
                                        Dim CurAtt As AttributeReference = CType(AttOid.GetObject(OpenMode.ForWrite), AttributeReference)

                                        ' SEE IF WE HAVE POINT NUMBER ATTRIBUTE...
                                        If AttNam.Contains(CurAtt.Tag) AndAlso PntLst.Contains(CurAtt.TextString) Then
                                            ExiPnts.Add(ExiEnt)
                                        End If   ' TEST LIST MATCH IF
                                    Next   ' FOR EACH ATTRIBUTE LOOP
                                End If   ' ATTRIBUTE IF
                            End If   ' PROPER BLOCK REFERENCE CHECK
                        Next   ' FOR EACH ENTITY IF

                        ' Only members whose point number is in PntLst are removed; all other
                        ' members stay.
                        AppGrp.Remove(ExiPnts)
                    End If   ' EXISTING GROUP IF
                End If   ' POINT DICTIONARY EXISTS IF


            End If   ' POINT LIST IF
        End If   ' NOT ALL POINTS IF
    End Sub

    Public Sub GroupPointsSet(ByVal GrpNam As String, ByVal PntLst As List(Of String))

        ' AS LONG AS IT IS NOT ALL POINTS THEN DO THIS...
        If GrpNam <> "_All Points" Then
            Dim AttNam As List(Of String)

            ' SYMBOL GROUP NAME...
            Dim SymDic As String = "DSPG_" & GrpNam

            ' SETUP ATTRIBUTE NAMES...
            AttNam = New List(Of String)(MapDefault.PntAttNam.Split(","c))

            ' FIRST GET GROUP AND DATABASE...
            Dim Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
            Dim AppDat As Database = Application.DocumentManager.MdiActiveDocument.Database
            Dim SymGrp As DBDictionary = CType(Trans.GetObject(AppDat.GroupDictionaryId, OpenMode.ForRead), DBDictionary)
            If SymGrp.Contains(SymDic) Then
                Dim AppGrp As Group = CType(Trans.GetObject(CType(SymGrp(SymDic), ObjectId), OpenMode.ForWrite), Group)
                ' The group is emptied first, so it ends up holding exactly the listed points
                ' found in model space.
                AppGrp.Clear()

                ' STARTING SELECTION OF POINTS...

                ' LOOK FOR MATCHING POINT ATTRIBUTE NUMBER...
                Dim BlkTbl As BlockTable = CType(AppDat.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
                Dim MdlSpc As BlockTableRecord = CType(Trans.GetObject(CType(BlkTbl, SymbolTable)(BlockTableRecord.ModelSpace), OpenMode.ForRead, False), BlockTableRecord)

                ' LOOP THROUGH POINTS ADDING TO GROUP EVERY POINT IN LIST...
                ' ADD POINTS TO GROUP...

                ' LOOP THROUGH EACH POINT...
                Dim TxtCmp As String
                Dim GrpIds As ObjectIdCollection = New ObjectIdCollection
                For Each EntOid As ObjectId In MdlSpc
                    Dim ModEnt As Entity = CType(Trans.GetObject(EntOid, OpenMode.ForRead), Entity)

                    ' IF WE HAVE BLOCK REFERENCE LOOP THROUGH ATTRIBUTES LOOKING FOR POINT NUMBER...
                    If TypeOf ModEnt Is BlockReference Then
                        Dim InsBlk As BlockReference = CType(ModEnt, BlockReference)

                        ' CHECK TO SEE IF WE HAVE ANY ATTRIBUTES ATTACHED...
                        If InsBlk.AttributeCollection.Count > 0 Then
                            ' LOOP THROUGH EACH ATTRIBUTE CHECKING TO SEE IF WE HAVE MATCH...
                            TxtCmp = ""
                            Dim AttCol As AttributeCollection = InsBlk.AttributeCollection
                            For Each AttOid As ObjectId In AttCol
                                ' GET REFERENCE STRUCTURE...
                                Dim CurAtt As AttributeReference = CType(AttOid.GetObject(OpenMode.ForWrite), AttributeReference)

                                ' SEE IF WE HAVE POINT NUMBER ATTRIBUTE...
                                If AttNam.Contains(CurAtt.Tag) Then
                                    TxtCmp = CurAtt.TextString

                                    ' SEE IF WE HAVE AN OID MATCH ADD TO LIST...
                                    If PntLst.Contains(TxtCmp) Then GrpIds.Add(EntOid)
                                End If
                            Next   ' ATTRIBUTE COLLECTION LOOP
                        End If   ' VALID REFERENCE
                    End If   ' REFERENCE CHECK
                Next   ' OBJECT ID AS SORTED LIST LOOP
                AppGrp.Append(GrpIds)
            End If   ' GROUP CONTAINS KEY IF
        End If   ' GROUP NAME IF
    End Sub

    Public Function GroupRange(ByVal GrpNam As String) As String
        GroupRange = ""

        ' SEE IF WE ARE DOING ALL POINTS...
        If GrpNam = "_All Points" Then
            ' CREATE LIST OF POINTS...
            Dim AllPnt As List(Of String) = New List(Of String)

            ' SETUP SELECTION FILTER...
            Dim SlcFlt As SelectionFilter
            Dim EntLst As List(Of TypedValue)

            ' SHOW ALL POINTS
            EntLst = New List(Of TypedValue)
            EntLst.Add(New TypedValue(0, "INSERT"))

            ' STORE BLOCK TABLE RECORD AND GET ALL POINTS...
            SlcFlt = New SelectionFilter(EntLst.ToArray())

            ' TAKE CARE OF INCLUSIVE WINDOWED AREA...
            Dim ObjRes As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(SlcFlt)
            If ObjRes.Status = PromptStatus.OK Then
                ' SETUP ATTRIBUTE NAMES...
                Dim AttNam As List(Of String) = New List(Of String)(MapDefault.PntAttNam.Split(","c))

                ' LOOP THROUGH EACH OBJECT FILTERING OUT CONFLICTS...
                For Each EntOid As ObjectId In ObjRes.Value.GetObjectIds
                    Dim EntVal As Entity = CType(EntOid.GetObject(OpenMode.ForRead), Entity)

                    ' CHECK TO SEE IF WE HAVE REFERENCE...
                    If TypeOf EntVal Is BlockReference Then
                        Dim PntFnd As Boolean = False
                        Dim BlkRef As BlockReference = CType(EntVal, BlockReference)

                        ' LOOP THROUGH ATTRIBUTES LOOKING FOR A MATCH...
                        For Each AttOid As ObjectId In BlkRef.AttributeCollection
                            Dim CurAtt As AttributeReference = CType(AttOid.GetObject(OpenMode.ForRead), AttributeReference)
                            If AttNam.Contains(CurAtt.Tag) Then
                                PntFnd = True : Exit For
                            End If
                        Next

                        ' FIND IN RANGE...
                        If PntFnd Then
                            ' GET SURVEY POINT...
                            AllPnt.Add(Block2Survey(BlkRef).Point)
                        End If
                    End If
                Next

                ' PROCESS STRING...
                If AllPnt.Count > 0 Then GroupRange = RangeString(AllPnt)
            End If
        Else
            Dim Trans As Transaction
            Dim AppDat As Database

            Trans = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
            AppDat = Application.DocumentManager.MdiActiveDocument.Database

            Dim SymGrp As DBDictionary
            SymGrp = CType(Trans.GetObject(AppDat.GroupDictionaryId, OpenMode.ForRead), DBDictionary)

            ' FIRST GET GROUP AND DATABASE...
            Dim AttNam As List(Of String)
            AttNam = New List(Of String)(MapDefault.PntAttNam.Split(","c))

            Dim SymDic As String = "DSPG_" & GrpNam
            If SymGrp.Contains(SymDic) Then
                Dim AppGrp As Group = CType(Trans.GetObject(CType(SymGrp(SymDic), ObjectId), OpenMode.ForRead), Group)

                ' GET ALL ENTITY OBJECT IDS...
                Dim AppIds() As ObjectId
                AppIds = AppGrp.GetAllEntityIds

                ' MAKE SURE WE HAVE SOME ID'S...
                If AppIds.Length > 0 Then
                    ' START A BUILD OF POINT LIST....
                    Dim PntLst As List(Of String)
                    PntLst = New List(Of String)

                    ' LOOP THROUGH ENTITIES LOOKING FOR BLOCK REFERENCES...
                    For Each AppOid As ObjectId In AppIds
                        Dim AppEnt As Entity = CType(Trans.GetObject(AppOid, OpenMode.ForRead), Entity)
                        If TypeOf AppEnt Is BlockReference Then
                            Dim BlkRef As BlockReference = CType(AppEnt, BlockReference)
                            If BlkRef.AttributeCollection.Count > 0 Then
                                Dim AttCol As AttributeCollection = BlkRef.AttributeCollection
                                ' LOOP THROUGH ATTRIBUTES SAVING MATCHED VALUES...
                                For Each AttOid As ObjectId In AttCol
                                    Dim AttRef As AttributeReference = CType(AttOid.GetObject(OpenMode.ForRead), AttributeReference)
                                    ' Every point-number attribute on a member is collected, and
                                    ' non-numeric numbers are kept for RangeString.
                                    If AttNam.Contains(AttRef.Tag) Then PntLst.Add(AttRef.TextString)
                                Next
                            End If
                        End If
                    Next

                    ' MAKE SURE WE HAVE VALUES...
                    If PntLst.Count > 0 Then GroupRange = RangeString(PntLst)
                End If
            End If
        End If
    End Function

    Public Function GroupRename(ByVal OldNam As String, ByVal NewNam As String) As Boolean
        ' DEFAULT TO NOT RENAMED...
        GroupRename = False

        ' FORMAT NAMES...
        Dim SrcDic As String = "DSPG_" & OldNam
        Dim NewDic As String = "DSPG_" & NewNam

        ' GET TRANSACTION AND GROUP DICTIONARY...
        Dim Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
        Dim SymGrp As DBDictionary = CType(Trans.GetObject(SupExtDatabase.ActDbs.GroupDictionaryId, OpenMode.ForWrite), DBDictionary)

        ' MAKE SURE SOURCE EXISTS AND DESTINATION DOES NOT...
        If SymGrp.Contains(SrcDic) AndAlso Not SymGrp.Contains(NewDic) Then
            ' Setting Name renames the group's dictionary key. The rename is refused when the
            ' source is missing or the target already exists.
            Dim SrcGrp As Group = CType(Trans.GetObject(CType(SymGrp(SrcDic), ObjectId), OpenMode.ForWrite), Group)
            SrcGrp.Name = NewDic
            GroupRename = True
        End If
    End Function

    Public Function RangeString(ByVal PntLst As List(Of SurveyPoint)) As String
        ' DEFAULT TO NO STRING...
        RangeString = ""

        If Not PntLst Is Nothing Then
            ' GET NUMBER LIST...
            Dim NumLst As List(Of Integer)
            Dim InSeqc As Boolean

            NumLst = New List(Of Integer)
            Dim ChrLst As List(Of String)
            ChrLst = New List(Of String)
            For Each PntDat As SurveyPoint In PntLst
                If IsNumeric(PntDat.Point) Then
                    ' Numbers go through CUInt and then CInt, so each must be a non-negative value
                    ' no greater than Integer.MaxValue, or OverflowException is thrown. Numeric
                    ' text with decimals is rounded.
                    NumLst.Add(CInt(CUInt(PntDat.Point)))
                Else
                    ChrLst.Add(PntDat.Point)
                End If
            Next

            ' GET ALL POINTS SORTED AS NUMBERS...
            NumLst.Sort()

            Dim NewNum As String
            Dim OldNum As String

            NewNum = ""
            OldNum = ""
            For Idx As Integer = 0 To NumLst.Count - 1
                NewNum = CStr(NumLst.Item(Idx))
                If GenStrings.IsValid(OldNum) Then
                    ' A number exactly one above the previous one extends the run; anything else
                    ' closes the run and starts a new item. For example, 1,2,3,5,7,8 plus "A"
                    ' gives "1-3,5,7-8,A". A repeated number starts a new item, so 4,4,5 gives
                    ' "4,4-5".
                    If CInt(NewNum) = CInt(OldNum) + 1 Then
                        ' SEQUENCE CONTINUES...
                        InSeqc = True
                    Else
                        ' SEQUENCE STOPPED...
                        If InSeqc Then
                            RangeString = RangeString & "-" & OldNum
                        End If

                        ' BEGIN NEW SEQUENCE...
                        RangeString = RangeString & "," & NewNum
                        InSeqc = False
                    End If
                End If

                ' GET NEW STRING VALUE...
                OldNum = NewNum

                ' IF WE HAVE EMPTY STRING BUILD IT...
                If RangeString = "" Then RangeString = NewNum
            Next

            ' SEE IF THERE IS A PENDING SEQUENCE TO FINISH...
            If InSeqc Then RangeString = RangeString & "-" & OldNum

            ' TACK ON ANY NON NUMERIC VALUES...
            If ChrLst.Count > 0 Then
                ' LOOP THROUGH EACH IN ALPHA ORDER...
                ChrLst.Sort()
                For Each PntStr As String In ChrLst
                    ' Non-numeric point numbers come after all numeric ones, in text order, each
                    ' separated by a comma.
                    RangeString = RangeString & IIf(RangeString.Length > 0, ",", "")
                    RangeString = RangeString & PntStr
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Takes a list of string and converts it to
    ''' a string of ranges.  Some Examples:
    ''' {"10", "11", "12", "13","14"} = 10-14
    ''' {"100", "102", "103", "104", "105"} = 100,102-105
    ''' </summary>
    ''' <param name="PntLst">
    ''' List(Of String) - String List of points.</param>
    ''' <returns>
    ''' String - The string representation of range of points.</returns>
    Public Function RangeString(ByVal PntLst As List(Of String)) As String
        ' DEFAULT TO NO STRING...
        Dim NewNum As String
        Dim OldNum As String

        RangeString = ""
        NewNum = ""
        OldNum = ""

        Dim InSeqc As Boolean
        InSeqc = False

        ' SORT THE LIST...
        DotNetSupp.GenStrings.SortNumericAlpha(PntLst)

        ' LOOP THROUGH THE LIST...
        For Each NewNum In PntLst
            ' ONLY WORRY ABOUT NUMBERS...
            If OldNum <> "" Then
                ' Only two numeric neighbours can form a run. A non-numeric entry is always
                ' written on its own after a comma.
                If IsNumeric(OldNum) AndAlso IsNumeric(NewNum) Then
                    If CInt(NewNum) = CInt(OldNum) + 1 Then
                        ' SEQUENCE CONTINUES...
                        InSeqc = True
                    Else
                        ' SEQUENCE STOPPED...
                        If InSeqc Then RangeString = RangeString & "-" & OldNum

                        ' BEGIN NEW SEQUENCE...
                        RangeString = RangeString & "," & NewNum
                        InSeqc = False
                    End If
                Else
                    ' NON NUMBER FORCED RANGE...
                    If InSeqc Then RangeString = RangeString & "-" & OldNum
                    RangeString = RangeString & "," & NewNum
                    InSeqc = False
                End If
            End If

            ' GET NEW STRING VALUE...
            OldNum = NewNum

            ' IF WE HAVE EMPTY STRING BUILD IT...
            If RangeString = "" Then RangeString = NewNum
        Next

        ' SEE IF THERE IS A PENDING SEQUENCE TO FINISH...
        If InSeqc Then RangeString = RangeString & "-" & OldNum
    End Function

    ''' <summary>
    ''' This command asumes that no out of range numbers will show in PntLst!
    ''' </summary>
    ''' <param name="PntLst">POint list.</param>
    ''' <returns>String representation of a range.</returns>
    Public Function RangeString(ByVal PntLst As List(Of Integer)) As String
        ' DEFAULT TO NO STRING...
        Dim NewNum As Integer
        Dim OldNum As Integer

        RangeString = ""
        ' A value of -1 marks "no previous number", so 0 can still be the first entry. This
        ' overload therefore expects only non-negative numbers.
        OldNum = -1

        Dim InSeqc As Boolean
        InSeqc = False

        ' SORT THE LIST...
        PntLst.Sort()

        ' LOOP THROUGH THE LIST...
        For Each NewNum In PntLst
            If OldNum > -1 Then
                ' Same rule as the other overloads. For example, {3,1,2,9} sorts to 1,2,3,9 and
                ' gives "1-3,9".
                If NewNum = OldNum + 1 Then
                    ' SEQUENCE CONTINUES...
                    InSeqc = True
                Else
                    ' SEQUENCE STOPPED...
                    If InSeqc Then RangeString = RangeString & "-" & OldNum

                    ' BEGIN NEW SEQUENCE...
                    RangeString = RangeString & "," & NewNum
                    InSeqc = False
                End If
            End If

            ' GET NEW STRING VALUE...
            OldNum = NewNum

            ' IF WE HAVE EMPTY STRING BUILD IT...
            If RangeString = "" Then RangeString = CStr(NewNum)
        Next

        ' SEE IF THERE IS A PENDING SEQUENCE TO FINISH...
        If InSeqc Then RangeString = RangeString & "-" & OldNum
    End Function

    ''' <summary>
    ''' Converts string range to list of strings.  Some Examples:
    ''' 10-14 = {"10", "11", "12", "13","14"}
    ''' 100,102-105 = {"100", "102", "103", "104", "105"}
    ''' </summary>
    ''' <param name="RngStr">
    ''' String - String representation of range.</param>
    ''' <returns>
    ''' List(Of String) - List of strings.</returns>
    Public Function RangeList(ByVal RngStr As String) As List(Of String)
        ' DEFAULTS TO NO VALUES...
        RangeList = New List(Of String)

        ' MAKE SURE RANGE HAS VALUES...
        If GenStrings.IsValid(RngStr) Then
            Dim MyLst As List(Of String)
            MyLst = New List(Of String)

            ' SPLIT APART STRING BY COMMA...
            Dim CmaArr() As String
            ' Items are split on commas only. Spaces are not trimmed, so "1, 2" yields the item "
            ' 2".
            CmaArr = Split(RngStr, ",")

            ' LOOP THROUGH EACH CELL SPITTING OUT VALUES...
            Dim DshArr() As String

            ' GET SIZE AND NUMBERS...
            Dim StrNum As Integer
            Dim EndNum As Integer

            Dim CurNum As String
            Dim CurIdx As Integer

            For Cnt As Integer = 0 To UBound(CmaArr, 1)
                ' CHECK FOR DASH...
                If InStr(CmaArr(Cnt), "-") <> 0 Then
                    DshArr = Split(CmaArr(Cnt), "-")
                    ' Each side of a dash must convert to an integer, or CInt throws. Only the
                    ' first two parts are used, so "1-5-9" reads as 1-5.
                    StrNum = CInt(DshArr(0))
                    EndNum = CInt(DshArr(1))

                    ' FILL ALL VALUES FOR RANGE...
                    If StrNum > 0 And EndNum > 0 Then
                        ' Both ends of a range must be above 0. A reversed range such as 14-10
                        ' adds nothing, because the loop counts upward.
                        For CurIdx = StrNum To EndNum
                            CurNum = CurIdx.ToString
                            If Not MyLst.Contains(CurNum) Then
                                MyLst.Add(CurNum)
                            End If
                        Next
                    End If
                Else
                    ' Duplicate items are dropped, and the first occurrence keeps its place until
                    ' the final sort.
                    If Not MyLst.Contains(CmaArr(Cnt)) Then
                        MyLst.Add(CmaArr(Cnt))
                    End If
                End If
            Next

            ' TRANSFER POINTS...
            RangeList.AddRange(MyLst.ToArray)
        End If

        ' SORT THE ORDER...
        DotNetSupp.GenStrings.SortNumericAlpha(RangeList)
    End Function

    Public Function Block2Survey(ByVal BlkRef As BlockReference) As SurveyPoint
        ' BUILD NEW RECORD...
        Block2Survey = New SurveyPoint

        ' GET BASIC UNLINKN VALUES...
        If BlkRef.AttributeCollection.Count > 0 Then
            ' Northing is Y, easting is X, and elevation is Z of the insertion point. The
            ' elevation attribute text is not read.
            Block2Survey.Northing = BlkRef.Position.Y
            Block2Survey.Easting = BlkRef.Position.X
            Block2Survey.Elevation = BlkRef.Position.Z
            Block2Survey.ObjectId = BlkRef.ObjectId
            Block2Survey.Layer = BlkRef.Layer

            ' SETUP POINT ATTRIBUTE EXTRACTION...
            Dim TagOid As ObjectId
            Dim TxtRef As AttributeReference

            ' SETUP ATTRIBUTE LISTS...
            Dim ValLst As List(Of String) = New List(Of String)(MapDefault.PntAttNam.Split(","c))
            Dim DesLst As List(Of String) = New List(Of String)(MapDefault.PntAttDes.Split(","c))
            Dim ElvLst As List(Of String) = New List(Of String)(MapDefault.PntAttElv.Split(","c))

            ' LOOP THROUGH ATTRIBUTES ASSIGNING VALUE ACCORDINGLY...
            For Each TagOid In BlkRef.AttributeCollection

                ' GRAB OBJECT BY ITS OBJECT ID...
                TxtRef = CType(TagOid.GetObject(OpenMode.ForRead), AttributeReference)

                'Comparison with default database atrribute lists...
                Using TxtRef
                    ' Tags are compared case-sensitively here. When several tags match the number
                    ' list, the last one read wins.
                    If ValLst.Contains(TxtRef.Tag) Then
                        Block2Survey.Point = TxtRef.TextString
                    ElseIf DesLst.Contains(TxtRef.Tag) Then
                        Block2Survey.RawDescription = TxtRef.TextString
                    ElseIf ElvLst.Contains(TxtRef.Tag) Then
                    End If
                End Using
            Next   ' ATTRIBUTE COLLECTION
            Block2Survey.Extended = SupExtEntity.GetExtended(BlkRef, "DSMW_XDATA")
            ' A block whose attributes include no point-number tag comes back with IsValid False.
            ' A block without attributes returns a fresh SurveyPoint whose fields are not filled
            ' in.
            Block2Survey.IsValid = Block2Survey.Point.Length > 0
        End If   ' ATTRIBUTE COUNT IF
    End Function

    Public Function NameIndex(ByVal PntLst As List(Of SurveyPoint)) As SortedDictionary(Of String, Integer)
        ' BUILD SORTED DICTIONARY...
        NameIndex = New SortedDictionary(Of String, Integer)

        Dim NamSrt As String
        For Idx As Integer = 0 To PntLst.Count - 1
            Dim PntDat As SurveyPoint = PntLst(Idx)
            NamSrt = ""
            If IsNumeric(PntDat.Point) Then
                ' Numeric names are zero-padded to ten digits so the string-keyed SortedDictionary
                ' orders them numerically. For example, "7" becomes "0000000007" and "12" becomes
                ' "0000000012". Values with more than ten digits are not padded further.
                NamSrt = Format(Val(PntDat.Point), "0000000000")
            Else
                ' When two points give the same key, only the index of the first is kept.
                NamSrt = PntDat.Point
            End If

            ' INSERT INTO DICTIONARY...
            If Not NameIndex.ContainsKey(NamSrt) Then NameIndex.Add(NamSrt, Idx)

        Next   ' END POINT LIST PROCESSING
    End Function

    Public Function SvyPntComp(ByVal PntOne As SurveyPoint, ByVal PntTwo As SurveyPoint) As Integer
        ' Two numeric point numbers are compared as integers. Otherwise the two texts are compared
        ' as strings, so "A10" comes before "A9".
        If IsNumeric(PntOne.Point) AndAlso IsNumeric(PntTwo.Point) Then
            ' The result is -1 when the first point is strictly lower, 0 when both are equal, and
            ' 1 otherwise.
            If DotNetSupp.GenStrings.ToInteger(PntOne.Point) < DotNetSupp.GenStrings.ToInteger(PntTwo.Point) Then Return -1
            If DotNetSupp.GenStrings.ToInteger(PntOne.Point) = DotNetSupp.GenStrings.ToInteger(PntTwo.Point) Then Return 0
        Else
            If PntOne.Point < PntTwo.Point Then Return -1
            If PntOne.Point = PntTwo.Point Then Return 0
        End If
        Return 1
    End Function
End Module
