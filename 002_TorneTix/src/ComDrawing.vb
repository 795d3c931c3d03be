' Builds profile section drawings inside named block definitions, and later labels them
' interactively. A caller drives the drawing side in this order: DrawInit creates or empties the
' block and stores a date key and the vertical scale in its Comments, DrawSetParms sets layers and
' text height, DrawGrid sets the block origin and draws the scaled grid, then DrawView and
' DrawLabel add polylines and text. DrawView stretches Y about the block origin by VerScl and tags
' each polyline with its source object's handle. AddLabels reads the comments and that tag back
' from a picked nested polyline, so the label routines can undo the exaggeration or measure the
' source 3D polyline.
Imports Autodesk.AutoCAD.Runtime
Imports acaapp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports DotNetSupp
Imports System.Globalization

Module ComDrawing


  'Registry Key Parms
  Const ObjKey As String = "ProLabSlp"
  'Profile Labels Data
  Dim SrcPts As List(Of Point3d)
  ''' <summary>
  ''' Polyline picked by AddLabels, in block definition coordinates; GenSlopeLabel matches its
  ''' vertices by index against SrcPts.
  ''' </summary>
  Dim ProPln As Autodesk.AutoCAD.DatabaseServices.Polyline = Nothing
  ''' <summary>
  ''' Block definition and reference of the picked section; the label routines reopen them by these
  ''' ids in their own transactions.
  ''' </summary>
  Dim BlkOid As ObjectId = ObjectId.Null
  Dim RefOid As ObjectId = ObjectId.Null
  ''' <summary>
  ''' Inverse of the picked reference's block transform, mapping WCS picks back into block
  ''' definition coordinates.
  ''' </summary>
  Dim UseMat As Matrix3d = Nothing
  ''' <summary>
  ''' Evaluated once, when the module's shared fields initialize, so it keeps the text size of the
  ''' database active at that moment.
  ''' </summary>
  Dim UseSiz As Double = SupExtDatabase.ActDbs.Textsize
  Dim SlpTpl As String = ""
  Dim VtxTpl As String = ""
  ''' <summary>
  ''' Vertical exaggeration set by DrawInit and applied by DrawGrid and DrawView; ExaFac is the same
  ''' value read back from the block comments when labelling.
  ''' </summary>
  Dim VerScl As Double = 1
  ''' <summary>
  ''' True only when the picked polyline carried a resolvable source handle, so slope labels use
  ''' true 3D distances from SrcPts.
  ''' </summary>
  Dim SrcAct As Boolean = False

  'Labels Local Data
  Dim _GrdLay As String = "0"
  Dim _TxtLay As String = "0"
  Dim _TxtHgt As Double = 1

  Public Sub AddLabels()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    ' Templates are re-read from the registry on every run, so edits made through the Templates
    ' option last only until the command ends.
    SlpTpl = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "SlpTpl", "[PerGrd,1]%"))
    VtxTpl = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "VtxTpl", "[PntElv,2]"))
    Dim PlnNes As New PromptNestedEntityOptions(vbCrLf & "DS> Select Nested Polyline to Label:")
    Dim PlnRes As PromptNestedEntityResult = SupExtEditor.ActEdt.GetNestedEntity(PlnNes)
    If (PlnRes.Status <> PromptStatus.OK) Then Return
    ProPln = Nothing
    SrcAct = False
    Using actTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      Dim PlnEnt As Entity = CType(PlnRes.ObjectId.GetObject(OpenMode.ForRead), Entity)
      If TypeOf PlnEnt Is Polyline Then
        ' Only a polyline nested exactly one block deep is accepted; deeper nesting or none is
        ' ignored silently.
        Dim blkOidCol As New ObjectIdCollection(PlnRes.GetContainers)
        If blkOidCol.Count = 1 Then
          Dim BlkRef As BlockReference = CType(blkOidCol(0).GetObject(OpenMode.ForRead), BlockReference)
          Dim BlkRec As BlockTableRecord = CType(BlkRef.BlockTableRecord.GetObject(OpenMode.ForRead, False), BlockTableRecord)
          Dim BlkComnts As String = BlkRec.Comments
          UseMat = BlkRef.BlockTransform.Inverse
          ' A comma in the block comments is how a section written by DrawInit is recognised, as
          ' "datekey,scale".
          If BlkComnts.Contains(",") Then
            Dim ComLst As New List(Of String)(BlkComnts.Split(","c))
            BasPnt = BlkRec.Origin
            ' Parsing everything after the first comma handles cultures whose decimal separator is
            ' a comma: DrawInit could write "key,2,50", where ComLst(1) would be only "2" but the
            ' substring "2,50" parses as 2.5. The fallback runs only when that parse fails.
            If Not Double.TryParse(BlkComnts.Substring(BlkComnts.IndexOf(","c) + 1), NumberStyles.Float, CultureInfo.CurrentCulture, ExaFac) Then ExaFac = GenStrings.ToDouble(ComLst(1))
            BlkOid = BlkRec.ObjectId
            RefOid = BlkRef.ObjectId
            SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("DS> Block Name:[{0}]  Date:[{1}]  VScale:[{2}]", BlkRec.Name, ComLst(0).Substring(0, 8), ExaFac.ToString("0.00")), True)
            If BlkOid.IsValid AndAlso RefOid.IsValid Then
              ProPln = CType(PlnEnt, Polyline)
              Dim AppNam As String = "DSMW_HANDREF"
              Dim TypLst() As Short = Nothing
              Dim ValLst() As Object = Nothing
              ' DrawView writes this xdata, app name then the source handle, so ValLst(1) holds
              ' the handle of the source 3D polyline.
              If SupExtEntity.XdataGet(ProPln, AppNam, TypLst, ValLst) Then
                Dim Hand3d As ObjectId = ObjectId.Null
                ' The handle comes back in different forms: a hex string on AutoCAD, converted
                ' here to a number, and a Handle value on other products.
                If SupExtEditor.ProductType(SupExtEditor.ActEdt) = SupExtEditor.ProductEnum.AutoCAD Then
                  Dim Ohand As Long = SupExtObjectId.ObjHnd2Dec(CStr(ValLst(1)))
                  Hand3d = SupExtDatabase.ActDbs.GetObjectId(False, New Handle(Ohand), 0)
                Else
                  Dim Ohand As Handle = CType(ValLst(1), Handle)
                  Hand3d = SupExtDatabase.ActDbs.GetObjectId(False, Ohand, 0)
                End If
                Dim Poly3D As Polyline3d = CType(Hand3d.GetObject(OpenMode.ForRead), Polyline3d)
                ' These points must line up one-to-one with the polyline's vertices, because
                ' GenSlopeLabel indexes both lists with the same vertex numbers.
                SrcPts = SupExtTransform.GetPoints(Poly3D.ObjectId)
                SrcAct = True
              End If
            End If
          Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Does Not Appear To Be A MapWorks Section !!!", True)
          End If
        End If
      End If
      actTrans.Commit()
    End Using
    If Not (ProPln Is Nothing) Then
      ' The first transaction is already disposed, so the polyline is reopened here to read its
      ' vertices during the option loop.
      Using PlnTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
      ProPln = CType(PlnTrn.GetObject(PlnRes.ObjectId, OpenMode.ForRead), Polyline)
      Dim Done As Boolean = False
      While Not Done
        Dim PnoOpt As New PromptKeywordOptions(vbLf & "DS> Option")
        PnoOpt.Keywords.Add("Slopes")
        PnoOpt.Keywords.Add("Templates")
        PnoOpt.Keywords.Add("Vertices")
        PnoOpt.Keywords.Add("eXit")
        PnoOpt.AllowNone = True
        ' Whichever option was chosen last is saved and offered as the default next time.
        PnoOpt.Keywords.Default = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "LabOpt", "Slopes"))
        Dim PnoRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(PnoOpt)
        If (PnoRes.Status = PromptStatus.OK) Or (PnoRes.Status = PromptStatus.None) Then
          GenRegistry.RegPutValue("MapWorks", ObjKey, "LabOpt", PnoRes.StringResult)
          Select Case PnoRes.StringResult
            Case "Slopes"
              ' OSMODE is forced to 1 so picks snap to vertices, and the Finally block restores
              ' the user's setting even if a prompt throws.
              Dim ModOsn As Short = CShort(Application.GetSystemVariable("OSMODE"))
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Osnap Temporarily Set to EndPoint ...", True)
              Application.SetSystemVariable("OSMODE", 1)
              Try
              Dim BegOpt As New PromptPointOptions(vbCrLf & "DS> Beginning Point:")
              Dim BegRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(BegOpt)
              If BegRes.Status = PromptStatus.OK Then
                Dim EndOpt As New PromptPointOptions(vbCrLf & "DS> Ending Point:")
                EndOpt.UseBasePoint = True
                EndOpt.BasePoint = BegRes.Value
                Dim EndRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(EndOpt)
                If EndRes.Status = PromptStatus.OK Then
                  ' Picks are WCS points on the reference; UseMat moves them into the definition
                  ' space where ProPln's vertices live.
                  Dim BegPnt As Point3d = BegRes.Value.TransformBy(UseMat)
                  Dim EndPnt As Point3d = EndRes.Value.TransformBy(UseMat)
                  Dim BegInd As Integer = SupExtPolyline.IndexOf(ProPln, BegPnt, Double.MaxValue)
                  Dim EndInd As Integer = SupExtPolyline.IndexOf(ProPln, EndPnt, Double.MaxValue)
                  ' Indices are ordered so picking right-to-left works too, e.g. picks at vertices
                  ' 5 and 2 become the range 2..5.
                  If BegInd > EndInd Then
                    Dim TmpInd As Integer = EndInd
                    EndInd = BegInd
                    BegInd = TmpInd
                  End If
                  ' One label per segment: range 2..5 labels the segments 2-3, 3-4 and 4-5.
                  For ItmInt As Integer = BegInd To EndInd - 1
                    GenSlopeLabel(ProPln.GetPoint3dAt(ItmInt), ProPln.GetPoint3dAt(ItmInt + 1))
                  Next
                End If
              End If
              Finally
                Application.SetSystemVariable("OSMODE", ModOsn)
              End Try
            Case "Templates"
              Dim InpStr As String = ""
              ' An entry replaces a template only if GenStrings.IsValid accepts it; otherwise the
              ' current template is kept.
              InpStr = InputBox("Enter Slope Template String", "Slope Template", SlpTpl)
              If GenStrings.IsValid(InpStr) Then SlpTpl = InpStr
              InpStr = InputBox("Enter Vertex Template String", "Vertex Template", VtxTpl)
              If GenStrings.IsValid(InpStr) Then VtxTpl = InpStr
            Case "Vertices"
              Dim ModOsn As Short = CShort(Application.GetSystemVariable("OSMODE"))
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Osnap Temporarily Set to EndPoint ...", True)
              Application.SetSystemVariable("OSMODE", 1)
              Try
              Dim BegOpt As New PromptPointOptions(vbCrLf & "DS> Beginning Point:")
              Dim BegRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(BegOpt)
              If BegRes.Status = PromptStatus.OK Then
                Dim EndOpt As New PromptPointOptions(vbCrLf & "DS> Ending Point:")
                EndOpt.UseBasePoint = True
                EndOpt.BasePoint = BegRes.Value
                Dim EndRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(EndOpt)
                If EndRes.Status = PromptStatus.OK Then
                  Dim BegPnt As Point3d = BegRes.Value.TransformBy(UseMat)
                  Dim EndPnt As Point3d = EndRes.Value.TransformBy(UseMat)
                  Dim BegInd As Integer = SupExtPolyline.IndexOf(ProPln, BegPnt, Double.MaxValue)
                  Dim EndInd As Integer = SupExtPolyline.IndexOf(ProPln, EndPnt, Double.MaxValue)
                  If BegInd > EndInd Then
                    Dim TmpInd As Integer = EndInd
                    EndInd = BegInd
                    BegInd = TmpInd
                  End If
                  ' Unlike slopes, the range is inclusive of both ends: range 2..5 labels four
                  ' vertices.
                  For ItmInt As Integer = BegInd To EndInd
                    GenVertexLabel(ProPln.GetPoint3dAt(ItmInt))
                  Next
                End If
              End If
              Finally
                Application.SetSystemVariable("OSMODE", ModOsn)
              End Try
            Case "eXit"
              ' Choosing eXit or cancelling the prompt ends the loop; any other status simply
              ' prompts again.
              Done = True
          End Select
        ElseIf (PnoRes.Status = PromptStatus.Cancel) Then
          Done = True
        End If
      End While
      PlnTrn.Commit()
      End Using
    End If
  End Sub

  Private BasPnt As Point3d = Nothing
  Private ExaFac As Double = 1


  ''' <summary>
  ''' Requires an open top transaction and an existing block; it returns silently if BlkNam is
  ''' absent. It sets the block origin to GrdMin, which DrawView and the labelling code later use as
  ''' the base for vertical scaling.
  ''' </summary>
  Sub DrawGrid(ByVal BlkNam As String, ByVal GrdMin As Point3d, ByVal GrdMax As Point3d, ByVal GrdInt As Point3d)
    Dim ActTbl As BlockTable = CType(SupExtDatabase.ActDbs.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
    If ActTbl.Has(BlkNam) = False Then Return
    Dim UsePnt As New Point3d(GrdMin.X, GrdMin.Y, 0)
    Dim activeTransaction As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
    Dim BlkRec As BlockTableRecord = CType(ActTbl(BlkNam).GetObject(OpenMode.ForWrite), BlockTableRecord)
    BlkRec.Origin = New Point3d(GrdMin.X, GrdMin.Y, 0)
    'Draw Grid Lines
    Dim BegLbl As Double = UsePnt.Y + ((GrdMin.Y - UsePnt.Y) * VerScl) - ((_TxtHgt / 2))
    ' The top end is scaled, e.g. GrdMin.Y 100, GrdMax.Y 120 and VerScl 5 give 100 + 20 × 5 = 200.
    Dim EndLbl As Double = UsePnt.Y + ((GrdMax.Y - UsePnt.Y) * VerScl)
    Dim HorGrd As Double
    For HorGrd = GrdMin.X To GrdMax.X Step GrdInt.X
      Dim VtxP1 As Point3d = New Point3d(HorGrd, BegLbl, 0)
      Dim VtxP2 As Point3d = New Point3d(HorGrd, EndLbl, 0)
      Dim GrdLin As Line = New Line(VtxP1, VtxP2)
      GrdLin.SetDatabaseDefaults()
      GrdLin.Layer = _GrdLay
      GrdLin.ColorIndex = IIf(_GrdLay = "0", 0, 256)
      BlkRec.AppendEntity(GrdLin)
      activeTransaction.AddNewlyCreatedDBObject(GrdLin, True)
      'Draw Horizontal Labels
      Dim LabTxt As New Autodesk.AutoCAD.DatabaseServices.MText()
      LabTxt.SetDatabaseDefaults()
      LabTxt.Attachment = AttachmentPoint.TopCenter
      LabTxt.TextHeight = _TxtHgt
      ' Station labels hang just under the grid bottom and show the X value rounded to a whole
      ' number.
      LabTxt.Location = New Point3d(HorGrd, GrdMin.Y - (_TxtHgt * 0.95), 0)
      LabTxt.Contents = HorGrd.ToString("0")
      LabTxt.Layer = _GrdLay
      LabTxt.ColorIndex = IIf(_GrdLay = "0", 0, 256)
      BlkRec.AppendEntity(LabTxt)
      activeTransaction.AddNewlyCreatedDBObject(LabTxt, True)
    Next
    Dim BegHor As Double = GrdMin.X - (_TxtHgt * 0.5)
    Dim EndHor As Double = GrdMax.X
    ' Elevation lines are placed at scaled heights but labelled with the true value: with origin Y
    ' 100 and VerScl 5, VerGrd 110 is drawn at Y 150 and labelled "110".
    For VerGrd As Double = GrdMin.Y To GrdMax.Y Step GrdInt.Y
      Dim RelGrd As Double = VerGrd
      If VerScl <> 1 Then RelGrd = UsePnt.Y + ((VerGrd - UsePnt.Y) * VerScl)
      Dim VtxP1 As Point3d = New Point3d(BegHor, RelGrd, 0)
      Dim VtxP2 As Point3d = New Point3d(EndHor, RelGrd, 0)
      Dim GrdLin As Line = New Line(VtxP1, VtxP2)
      GrdLin.SetDatabaseDefaults()
      GrdLin.Layer = _GrdLay
      GrdLin.ColorIndex = IIf(_GrdLay = "0", 0, 256)
      BlkRec.AppendEntity(GrdLin)
      activeTransaction.AddNewlyCreatedDBObject(GrdLin, True)
      'Draw Vertical Labels
      Dim LabTxt As New Autodesk.AutoCAD.DatabaseServices.MText()
      LabTxt.SetDatabaseDefaults()
      LabTxt.Attachment = AttachmentPoint.MiddleRight
      LabTxt.TextHeight = _TxtHgt
      LabTxt.Location = New Point3d((VtxP1.X - (_TxtHgt * 0.5)), VtxP1.Y, 0)
      LabTxt.Contents = VerGrd.ToString("0")
      LabTxt.Layer = _GrdLay
      LabTxt.ColorIndex = IIf(_GrdLay = "0", 0, 256)
      BlkRec.AppendEntity(LabTxt)
      activeTransaction.AddNewlyCreatedDBObject(LabTxt, True)
    Next
  End Sub

  ''' <summary>
  ''' Creates the block, or empties an existing one, then records the scale both in VerScl for this
  ''' session and in Comments for AddLabels to read back. It runs before DrawGrid and DrawView so
  ''' they use the new scale.
  ''' </summary>
  Sub DrawInit(ByVal BlkNam As String, ByVal UseScl As Double)
    Dim ActTbl As BlockTable = CType(SupExtDatabase.ActDbs.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
    Dim BlkRec As BlockTableRecord = Nothing
    If ActTbl.Has(BlkNam) = False Then
      SupExtDatabase.BlockAdd(SupExtDatabase.ActDbs, BlkNam)
      BlkRec = CType(ActTbl(BlkNam).GetObject(OpenMode.ForWrite), BlockTableRecord)
    Else
      BlkRec = CType(ActTbl(BlkNam).GetObject(OpenMode.ForWrite), BlockTableRecord)
      SupExtBlockRec.EmptyContents(BlkRec, Nothing)
    End If
    VerScl = UseScl
    ' The scale is formatted with the current culture, which is why AddLabels parses it back with
    ' the current culture.
    BlkRec.Comments = GenDateTime.DateTimeKey(Nothing) & "," & Format(UseScl, "0.00")
  End Sub

  ''' <summary>
  ''' LabAtt is cast straight to AttachmentPoint, so callers pass the enum's integer value. Text
  ''' goes into the block definition under the caller's top transaction, on _TxtLay.
  ''' </summary>
  Sub DrawLabel(ByVal BlkNam As String, ByVal LabTxt As String, ByVal LabPos As Point3d, ByVal LabHgt As Double, ByVal LabAtt As Integer, Optional ByVal LabRot As Double = 0)
    Dim activeTransaction As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
    Dim BlkRec As BlockTableRecord = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, BlkNam, OpenMode.ForWrite)
    Dim NewTxt As New Autodesk.AutoCAD.DatabaseServices.MText()
    NewTxt.Attachment = CType(LabAtt, AttachmentPoint)
    NewTxt.Layer = _TxtLay
    NewTxt.ColorIndex = IIf(_TxtLay = "0", 0, 256)
    NewTxt.TextHeight = LabHgt
    NewTxt.Location = LabPos
    NewTxt.Rotation = LabRot
    NewTxt.Contents = LabTxt
    BlkRec.AppendEntity(NewTxt)
    activeTransaction.AddNewlyCreatedDBObject(NewTxt, True)
  End Sub

  Sub DrawSetParms(ByVal GrdLay As String, ByVal TxtLay As String, ByVal TxtHgt As Double)
    _GrdLay = GrdLay
    _TxtLay = TxtLay
    _TxtHgt = TxtHgt
  End Sub

  ''' <summary>
  ''' The block origin set by DrawGrid is the base for vertical scaling here, so DrawGrid must run
  ''' first for the points to line up with the grid.
  ''' </summary>
  Sub DrawView(ByVal BlkNam As String, ByVal PntLst As List(Of Point2d), ByVal UseCol As Long, ByVal SrcOid As ObjectId, Optional ByVal UseLtp As String = "Continuous")
    Dim ActTbl As BlockTable = CType(SupExtDatabase.ActDbs.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
    If ActTbl.Has(BlkNam) Then
      Dim activeTransaction As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
      Dim CurVpt As BlockTableRecord = CType(ActTbl(BlkNam).GetObject(OpenMode.ForWrite), BlockTableRecord)
      Dim CurOrg As Point3d = CurVpt.Origin
      If (VerScl <> 1) Then
        ' Scaled points are written back into the caller's list, because List is a reference type;
        ' a caller reusing the list sees exaggerated Y values.
        For PntIdx As Integer = 0 To PntLst.Count - 1
          Dim UseX As Double = PntLst.Item(PntIdx).X
          Dim UseY As Double = PntLst.Item(PntIdx).Y
          If (VerScl <> 1) Then
            UseY = CurOrg.Y + ((UseY - CurOrg.Y) * VerScl)
          End If
          PntLst.Item(PntIdx) = New Point2d(UseX, UseY)
        Next
      End If
      Dim UsePln As New Polyline(PntLst.Count)
      UsePln.SetDatabaseDefaults()
      UsePln.ColorIndex = UseCol
      UsePln.LinetypeId = SupExtDatabase.LtypeAdd(SupExtDatabase.ActDbs, UseLtp)
      For Each VtxObj As Point2d In PntLst
        UsePln.AddVertexAt(UsePln.NumberOfVertices, VtxObj, 0, 0, 0)
      Next
      CurVpt.AppendEntity(UsePln)
      activeTransaction.AddNewlyCreatedDBObject(UsePln, True)
      ' Tagging the polyline with the source handle lets AddLabels find the original 3D polyline
      ' later; an invalid id leaves the polyline untagged, and slope labels then fall back to
      ' drawn geometry.
      If SrcOid.IsValid Then
        Dim TypLst(1) As Integer
        Dim ValLst(1) As Object
        TypLst(0) = 1001
        ValLst(0) = "DSMW_HANDREF"
        TypLst(1) = 1005
        ValLst(1) = SrcOid.Handle
        SupExtEntity.XdataSet(UsePln, TypLst, ValLst)
      End If
    End If
  End Sub

  Private Sub GenSlopeLabel(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d)
    Dim SlpAng As Double
    Dim SlpPer As Double
    Dim SlpMid As Point3d = SupExtPoint3d.HalfWayTo(BegPnt, EndPnt)
    ' The label point is pushed a third of the text size off the segment midpoint, perpendicular
    ' to the segment, so the text does not sit on the line.
    SlpMid = SupExtMath.PntPolar(SlpMid, SupExtMath.Azimuth(EndPnt, BegPnt) + 90, UseSiz / 3, Double.MinValue)
    Dim SrcLen As Double
    Dim SrcVer As Double
    Dim SrcSlp As Double
    If SrcAct Then
      Dim BegInd As Integer = 0
      Dim EndInd As Integer = 0
      For PtxInd As Integer = 0 To ProPln.NumberOfVertices - 1
        ' The points passed in are ProPln's own vertices, so the tight tolerance finds exact
        ' matches; the indices then address SrcPts.
        If SupExtMath.PntEqual(ProPln.GetPoint3dAt(PtxInd), BegPnt, False, 0.00000001) Then BegInd = PtxInd
        If SupExtMath.PntEqual(ProPln.GetPoint3dAt(PtxInd), EndPnt, False, 0.00000001) Then EndInd = PtxInd
      Next
      ' When both indices are 0 nothing is measured and SrcLen and SrcVer stay 0, giving a
      ' zero-valued label.
      If BegInd + EndInd > 0 Then
        SrcLen = 0
        For Npt As Integer = BegInd To EndInd - 1
          ' True length is summed along the 3D source points between the two vertices, and the
          ' rise is their Z difference.
          SrcLen += SupExtMath.Distance(SrcPts(Npt + 0), SrcPts(Npt + 1), False)
        Next
        SrcVer = SrcPts.Item(EndInd).Z - SrcPts.Item(BegInd).Z
      End If
    Else
      SrcLen = EndPnt.X - BegPnt.X
      SrcVer = EndPnt.Y - BegPnt.Y
      ' Without a source polyline, the drawn rise is divided by the exaggeration: a segment from
      ' (10,100) to (30,110) with factor 5 gives run 20 and rise 2.
      If ExaFac <> 1 Then SrcVer /= ExaFac
    End If
    SrcSlp = Math.Sqrt((SrcLen ^ 2) + (SrcVer ^ 2))
    ' IIf evaluates both branches, but double division by zero yields infinity or NaN rather than
    ' an exception, so the 0 fallback is what a zero run returns. For run 20 and rise 2 this gives
    ' about 5.71 degrees, 10 percent grade, ratio 10 and slope distance about 20.10.
    SlpAng = Math.Abs(IIf(SrcLen > 0, GenConvert.Rad2Deg(Math.Atan(SrcVer / SrcLen)), 0))
    SlpPer = Math.Abs(IIf(SrcLen > 0, (SrcVer / SrcLen) * 100, 0))
    Dim BtxRat As Double = Math.Abs(IIf(SrcVer <> 0, (Math.Abs(SrcLen) / Math.Abs(SrcVer)), 0))
    Dim activeTransaction As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
    Try
      Dim BlkRec As BlockTableRecord = CType(BlkOid.GetObject(OpenMode.ForWrite), BlockTableRecord)
      Dim BlkRef As BlockReference = CType(RefOid.GetObject(OpenMode.ForWrite), BlockReference)
      Dim NewTxt As New Autodesk.AutoCAD.DatabaseServices.MText()
      NewTxt.SetDatabaseDefaults()
      NewTxt.Location = SlpMid
      NewTxt.TextHeight = UseSiz
      NewTxt.Attachment = AttachmentPoint.BottomCenter
      NewTxt.Rotation = SupExtMath.AngleMath(BegPnt, EndPnt)
      NewTxt.Contents = SlpTpl
      ' Each token "[Name,n]" with n from 0 to 8 becomes the value with n decimals, e.g. the
      ' default "[PerGrd,1]%" becomes "10.0%"; tokens with other digit counts stay as literal
      ' text.
      For DecPnt As Integer = 0 To 8
        NewTxt.Contents = NewTxt.Contents.Replace("[DegSlp," & DecPnt.ToString & "]", SlpAng.ToString("f" & DecPnt.ToString))
        NewTxt.Contents = NewTxt.Contents.Replace("[PerGrd," & DecPnt.ToString & "]", SlpPer.ToString("f" & DecPnt.ToString))
        NewTxt.Contents = NewTxt.Contents.Replace("[SlpRat," & DecPnt.ToString & "]", BtxRat.ToString("f" & DecPnt.ToString))
        NewTxt.Contents = NewTxt.Contents.Replace("[SlpDis," & DecPnt.ToString & "]", SrcSlp.ToString("f" & DecPnt.ToString))
        NewTxt.Contents = NewTxt.Contents.Replace("[HorDis," & DecPnt.ToString & "]", SrcLen.ToString("f" & DecPnt.ToString))
        NewTxt.Contents = NewTxt.Contents.Replace("[VerDis," & DecPnt.ToString & "]", SrcVer.ToString("f" & DecPnt.ToString))
      Next
      ' The text is added to the block definition, so every reference of that block shows it, and
      ' the reference is updated to redraw.
      BlkRec.AppendEntity(NewTxt)
      activeTransaction.AddNewlyCreatedDBObject(NewTxt, True)
      SupExtEntity.Update(BlkRef)
      activeTransaction.Commit()
    Finally
      If (activeTransaction IsNot Nothing) Then activeTransaction.Dispose()
    End Try
  End Sub

  Private Sub GenVertexLabel(ByVal VtxPnt As Point3d)
    Dim VtxStn As Double = VtxPnt.X
    ' The exaggeration is undone about the block origin: origin Y 100, factor 5 and drawn Y 150
    ' give elevation 110, shown as "110.00" by the default "[PntElv,2]" template.
    Dim VtxElv As Double = BasPnt.Y + ((VtxPnt.Y - BasPnt.Y) / ExaFac)
    Dim LabPos As Point3d = VtxPnt
    LabPos = SupExtMath.PntPolar(LabPos, 180, UseSiz * 0.5, Double.MinValue)
    Using activeTransaction As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
      Dim BlkRec As BlockTableRecord = CType(BlkOid.GetObject(OpenMode.ForWrite), BlockTableRecord)
      Dim BlkRef As BlockReference = CType(RefOid.GetObject(OpenMode.ForWrite), BlockReference)
      Dim NewTxt As New Autodesk.AutoCAD.DatabaseServices.MText()
      NewTxt.SetDatabaseDefaults()
      NewTxt.Location = LabPos
      NewTxt.TextHeight = UseSiz
      NewTxt.Attachment = AttachmentPoint.TopCenter
      NewTxt.Contents = VtxTpl
      ' Only "[PntSta,n]" and "[PntElv,n]" with n from 0 to 8 are replaced, with n decimals.
      For DecPnt As Integer = 0 To 8
        NewTxt.Contents = NewTxt.Contents.Replace("[PntSta," & DecPnt.ToString & "]", VtxStn.ToString("f" & DecPnt.ToString))
        NewTxt.Contents = NewTxt.Contents.Replace("[PntElv," & DecPnt.ToString & "]", VtxElv.ToString("f" & DecPnt.ToString))
      Next
      BlkRec.AppendEntity(NewTxt)
      activeTransaction.AddNewlyCreatedDBObject(NewTxt, True)
      SupExtEntity.Update(BlkRef)
      activeTransaction.Commit()
    End Using
  End Sub

End Module
