' Editor commands that edit attributes and survey points in the active drawing. Attribute applies
' one keyword action to a picked nested attribute. Average moves one of several selected points to
' their mean location and erases the others. Centroids adds a survey point at each selected
' entity's centroid. ConvertExplode explodes proxy objects (and COGO points outside plain AutoCAD)
' and rebuilds a survey point from two crossing segments and the text beside them. Each command
' does its database work in one transaction on the active database and commits it at the end.
' Chosen options are written back to the registry under "MapWorks" and read as the next run's
' default.
Imports MapWorksAC10.DotNetSupp
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry


Partial Public Module PntCmdUtils


  '/--------------------------------------------------------------------------------------\
  ' Attribute - Edit a Nested Attribute Reference
  '\--------------------------------------------------------------------------------------/

  Public Sub Attribute()

    '/- Set Command Name to Track
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    ' GetNestedEntity lets the user pick inside a block reference, so the returned ObjectId is the
    ' attribute itself, not the block that holds it.
    Dim PntSelOpt As New Autodesk.AutoCAD.EditorInput.PromptNestedEntityOptions(vbCrLf + "Select Attribute:")
    Dim PntSelRes As Autodesk.AutoCAD.EditorInput.PromptEntityResult = SupExtEditor.ActEdt.GetNestedEntity(PntSelOpt)
    If PntSelRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then

      Dim objId As Autodesk.AutoCAD.DatabaseServices.ObjectId = PntSelRes.ObjectId

      ' The transaction is committed on every path, including a wrong entity type or a cancelled
      ' keyword prompt; in those cases nothing has been modified.
      Using Trans As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        Dim objEnt As Autodesk.AutoCAD.DatabaseServices.Entity = objId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
        ' Any other nested entity type is silently ignored.
        If TypeOf objEnt Is AttributeReference Then
          Dim objAttRef As Autodesk.AutoCAD.DatabaseServices.AttributeReference = objEnt
          Dim KeyOpt As New Autodesk.AutoCAD.EditorInput.PromptKeywordOptions(vbCrLf + "DS> Option:")
          KeyOpt.Keywords.Add("Erase")
          KeyOpt.Keywords.Add("Flip")
          KeyOpt.Keywords.Add("Lock")
          KeyOpt.Keywords.Add("Position")
          KeyOpt.Keywords.Add("Rotation")
          KeyOpt.Keywords.Add("Text")
          KeyOpt.Keywords.Add("Unlock")
          KeyOpt.Keywords.Add("Width")
          KeyOpt.AllowNone = True
          ' The default keyword is the last stored choice, or "Position" if none has been stored.
          KeyOpt.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "PntEdtAtt", "MthOpt", "Position")
          Dim KeyRes As Autodesk.AutoCAD.EditorInput.PromptResult = SupExtEditor.ActEdt.GetKeywords(KeyOpt)
          If KeyRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            ' The choice is saved before the action runs, so it becomes the next default even if a
            ' later prompt in that action is cancelled.
            DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PntEdtAtt", "MthOpt", KeyRes.StringResult)
            Select Case KeyRes.StringResult
              Case "Erase"
                objAttRef.Erase()
              Case "Flip"
                ' Rotating 180 degrees about the Z axis through the centre of the geometric
                ' extents turns the text over in place, instead of swinging it around its
                ' insertion point.
                objAttRef.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Rotation(Math.PI, New Autodesk.AutoCAD.Geometry.Vector3d(0, 0, 1), SupExtExtents3d.Center(objAttRef.GeometricExtents)))
              Case "Lock"
                objAttRef.LockPositionInBlock = True
              Case "Position"
                Dim PntLocOpt As New Autodesk.AutoCAD.EditorInput.PromptPointOptions(vbCrLf + "DS> New Point:")
                PntLocOpt.UseBasePoint = True
                ' With BasePoint set to the current position, the cursor shows a rubber band from
                ' the attribute to the new point.
                PntLocOpt.BasePoint = objAttRef.Position
                Dim PntLocRes As Autodesk.AutoCAD.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(PntLocOpt)
                If PntLocRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                  ' The displacement is the vector from the current position to the picked point.
                  ' For example, (10,5,0) to (12,8,0) gives (2,3,0), which moves the attribute,
                  ' including its alignment, by that amount.
                  Dim PntMin As Autodesk.AutoCAD.Geometry.Vector3d = objAttRef.Position.GetVectorTo(PntLocRes.Value)
                  objAttRef.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Displacement(PntMin))
                End If
              Case "Rotation"
                Dim PntLocOpt As New Autodesk.AutoCAD.EditorInput.PromptPointOptions(vbCrLf + "DS> Rotation Point:")
                PntLocOpt.UseBasePoint = True
                PntLocOpt.BasePoint = objAttRef.Position
                Dim PntLocRes As Autodesk.AutoCAD.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(PntLocOpt)
                If PntLocRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                  ' The azimuth from the position to the pick is converted by Azimuth2Math. Only
                  ' the difference from the current Rotation is applied, about the position, so
                  ' the attribute ends at the converted angle. For example, with a current
                  ' rotation of 0.5 rad and a target of 1.2 rad, it turns by 0.7.
                  Dim RotAzi As Double = SupExtMath.Azimuth(objAttRef.Position, PntLocRes.Value)
                  Dim RotMth As Double = DotNetSupp.GenMath.Azimuth2Math(RotAzi)
                  Dim RotAdd As Double = RotMth - objAttRef.Rotation
                  objAttRef.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Rotation(RotAdd, New Autodesk.AutoCAD.Geometry.Vector3d(0, 0, 1), objAttRef.Position))
                End If
              Case "Text"
                Dim ActWinRec As System.Drawing.Rectangle = SupExtEditor.WindowsRect(SupExtEditor.ActEdt)
                Dim CogPnt As String = InputBox("Attribute Edit:", "Attribute String", objAttRef.TextString)
                ' The text is replaced only when GenStrings.IsValid accepts the entry; otherwise
                ' the existing string is kept.
                If DotNetSupp.GenStrings.IsValid(CogPnt) Then
                  objAttRef.TextString = CogPnt
                End If
              Case "Unlock"
                objAttRef.LockPositionInBlock = False
              Case "Width"
                Dim PntWidOpt As New Autodesk.AutoCAD.EditorInput.PromptDoubleOptions(vbCrLf + "DS> Width Factor:")
                ' The prompt defaults to the last width factor used, or 1.0 if none is stored. An
                ' accepted value is stored before it is applied.
                PntWidOpt.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "PntEdtAtt", "WidVal", 1.0)
                Dim PntWidRes As Autodesk.AutoCAD.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(PntWidOpt)
                If PntWidRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                  DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PntEdtAtt", "WidVal", PntWidRes.Value)
                  objAttRef.WidthFactor = PntWidRes.Value
                End If
            End Select
          End If
        End If
        Trans.Commit()
      End Using
    End If
  End Sub

  '/--------------------------------------------------------------------------------------\
  ' Average
  '\--------------------------------------------------------------------------------------/
  '
  Public Sub Average()
    '/- Set Command Name to Track
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    ' The transaction spans selection, preview, relocation and erase, so the move and the erase
    ' commit together.
    Using Trans As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Points to Process ...", True)
      Dim AveColSur As List(Of SurveyPoint) = Points.SelectPoints("")
      If AveColSur.Count > 0 Then
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & AveColSur.Count.ToString & ") Points Selected.", True)
        ' The coordinates are summed and then divided by the count. The count is at least one
        ' inside this branch, so the division is defined. For example, (E0,N0,Z10) and (E2,N4,Z12)
        ' average to (1,2,11).
        Dim PntEst As Double = 0
        Dim PntNor As Double = 0
        Dim PntEle As Double = 0
        Dim AveObjNum As Integer = AveColSur.Count
        For Each SurPnt As SurveyPoint In AveColSur
          PntNor += SurPnt.Northing
          PntEst += SurPnt.Easting
          PntEle += SurPnt.Elevation
        Next
        ' Point3d takes X = Easting and Y = Northing.
        Dim AveCenPnt As New Point3d(PntEst / AveObjNum, PntNor / AveObjNum, PntEle / AveObjNum)
        '
        SupExtEditor.DrawClear(SupExtEditor.ActEdt)
        ' Each point is drawn to the mean and its azimuth and distance (four decimals) are echoed,
        ' so the user can see each point's offset before choosing.
        For Each SurPnt As SurveyPoint In AveColSur
          Dim SurBeg As Point3d = SurPnt.Location
          SupExtEditor.DrawLine(SupExtEditor.ActEdt, SurBeg, AveCenPnt, 7)
          Dim PntAng As String = DotNetSupp.GenFormat.FmtDmsAng(SupExtMath.Azimuth(SurBeg, AveCenPnt), 0)
          Dim PntDis As String = SupExtMath.Distance(SurBeg, AveCenPnt, False).ToString("0.0000")
          SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("P:{0}  A:{1}  D:{2}", SurPnt.Point, PntAng, PntDis), True)
        Next
        ' The dot marks the mean location.
        SupExtEditor.DrawDot(SupExtEditor.ActEdt, AveCenPnt, 10)
        '
        Dim RetPntRes As Points.PickPoint = Points.SelectPoint("DS> Retain Point:", Nothing)
        If RetPntRes.PntOid.IsValid Then
          Dim EraPntLis As New List(Of ObjectId)
          Dim RetPntFnd As Boolean = False
          For Each SurPnt As SurveyPoint In AveColSur
            ' The matching point takes the mean location and is written back through
            ' Points.Relocate; every other selected point is queued for erase.
            If SurPnt.ObjectId.Equals(RetPntRes.PntOid) Then
              SurPnt.Location = AveCenPnt
              Points.Relocate(SurPnt)
              RetPntFnd = True
            Else
              EraPntLis.Add(SurPnt.ObjectId)
            End If
          Next
          ' If the pick was not one of the selected points, nothing is erased.
          If RetPntFnd Then
            SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, EraPntLis)
          End If
        End If
        '
        SupExtEditor.DrawClear(SupExtEditor.ActEdt)
      End If
      '
      Trans.Commit()
    End Using
  End Sub


  Public Sub Centroids()
    '/- Set Command Name to Track
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    Dim EntSetSel As Autodesk.AutoCAD.EditorInput.PromptSelectionResult
    Dim SelFilAra(0) As Autodesk.AutoCAD.DatabaseServices.TypedValue
    ' No selection filter is used, so any entity type can be picked.
    EntSetSel = SupExtEditor.ActEdt.GetSelection()
    If EntSetSel.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
      '
      Dim CenTypLis As New List(Of String)(New String() {"Average", "Median", "Standard", "Extents", "Inside"})
      Dim CenTypOpt As New PromptKeywordOptions(vbCrLf + "DS> Method ")
      CenTypOpt.Keywords.Add("Average")
      CenTypOpt.Keywords.Add("Extents")
      CenTypOpt.Keywords.Add("Inside")
      CenTypOpt.Keywords.Add("Median")
      CenTypOpt.Keywords.Add("Standard")
      CenTypOpt.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "PntMulCmd", "CenMth", "Standard")
      Dim CenTypRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(CenTypOpt)
      If CenTypRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PntMulCmd", "CenMth", CenTypRes.StringResult)
        Using Trans As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
          '
          Dim PolInfCol As New List(Of Point3d)
          Dim ObjIdsCol As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection = New ObjectIdCollection(EntSetSel.Value.GetObjectIds)
          For Each VarOid As Autodesk.AutoCAD.DatabaseServices.ObjectId In ObjIdsCol
            Dim EntObj As Autodesk.AutoCAD.DatabaseServices.Entity = VarOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            ' The method index is the same on every iteration; it depends only on the keyword
            ' chosen.
            Dim CenMth As Integer = CenTypLis.IndexOf(CenTypRes.StringResult)
            Dim PntLis As List(Of Point3d) = SupExtEntity.Points(EntObj, -1.0)
            ' Each selected entity contributes one centroid, calculated from the points
            ' SupExtEntity.Points extracts from it.
            PolInfCol.Add(SupExtPoint3d.Centroid(PntLis, CType(CenMth, SupExtPoint3d.CentroidMethod)))
          Next
          ' PurgeDups runs on the list in place before conversion, so its result decides how many
          ' points are created.
          SupExtPoint3d.PurgeDups(PolInfCol, False)
          '
          Dim SurColPnt As New List(Of SurveyPoint)
          For Each CenPnt As Point3d In PolInfCol
            SurColPnt.Add(New SurveyPoint(CenPnt))
          Next
          Points.Add(SurColPnt, False, "")
          Trans.Commit()
        End Using
      End If
    End If
  End Sub

  '/--------------------------------------------------------------------------------------\
  ' ConvertExplode - Explode Proxy Objects to Survey Points
  '\--------------------------------------------------------------------------------------/
  '
  Public Sub ConvertExplode()
    '/- Set Command Name to Track
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    Dim SelFilAra As New List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
    ' DXF code 0 with "*" matches every entity type. The real type test is made per object against
    ' PntTypLis.
    SelFilAra.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(0, "*"))
    '
    Dim RejIdsCol As List(Of ObjectId)
    Dim InvIdsCol As List(Of ObjectId)
    Dim ObjEntCol As List(Of SurveyPoint)
    ' Proxy entities are always eligible. COGO points are added only when the host product is not
    ' plain AutoCAD.
    Dim PntTypLis As New List(Of String)(New String() {"ACAD_PROXY_ENTITY"})
    If SupExtEditor.ProductType(SupExtEditor.ActEdt) <> SupExtEditor.ProductEnum.AutoCAD Then
      PntTypLis.Add("AECC_COGO_POINT")
    End If
    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Objects to Explode & Analyze ...", True)
    Dim SelFilObj As New Autodesk.AutoCAD.EditorInput.SelectionFilter(SelFilAra.ToArray)
    Dim PntSelRes As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFilObj)
    If PntSelRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
      RejIdsCol = New List(Of ObjectId)
      ObjEntCol = New List(Of SurveyPoint)
      InvIdsCol = New List(Of ObjectId)(PntSelRes.Value.GetObjectIds)
      Using Trans As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        For Each ObjOid As ObjectId In InvIdsCol
          ' Testing ObjectClass.DxfName skips unsupported objects without opening them.
          If PntTypLis.Contains(ObjOid.ObjectClass.DxfName) Then
            Dim EntLay As String = ""
            Dim LinCol As New List(Of Segment)
            Dim SymCol As New List(Of SupExtEditor.PntLabType)
            Using ObjEnt As Entity = ObjOid.GetObject(OpenMode.ForWrite)
              EntLay = ObjEnt.Layer
              Dim ExpObj As New DBObjectCollection
              ' Explode fills ExpObj with new in-memory objects; none of them is added to the
              ' database.
              ObjEnt.Explode(ExpObj)
              If ExpObj.Count > 0 Then
                For Each VarObj As Object In ExpObj
                  ' The exploded object's type name, passed through SplitLast and upper-cased,
                  ' picks the handler. Types other than LINE, POLYLINE and MTEXT are skipped.
                  Select Case DotNetSupp.GenStrings.SplitLast(VarObj.GetType.ToString(), "").ToUpper
                    Case "LINE"
                      Using BlkLin As Autodesk.AutoCAD.DatabaseServices.Line = VarObj
                        Dim SegCog As New Segment()
                        SegCog.BegPnt = BlkLin.StartPoint
                        SegCog.EndPnt = BlkLin.EndPoint
                        LinCol.Add(SegCog)
                      End Using
                    Case "POLYLINE"
                      Using BlkLin As Autodesk.AutoCAD.DatabaseServices.Polyline = VarObj
                        ' Only two-vertex polylines count as segments; longer ones are ignored.
                        If BlkLin.NumberOfVertices = 2 Then
                          Dim SegCog As New Segment()
                          SegCog.BegPnt = BlkLin.GetPoint3dAt(0)
                          SegCog.EndPnt = BlkLin.GetPoint3dAt(1)
                          LinCol.Add(SegCog)
                        End If
                      End Using
                    Case "MTEXT"
                      Using BlkTxt As Autodesk.AutoCAD.DatabaseServices.MText = VarObj
                        Dim CogStr As New SupExtEditor.PntLabType
                        CogStr.PntLoc = BlkTxt.Location
                        ' MText.Text returns the content without formatting codes, which the
                        ' numeric tests below rely on.
                        CogStr.LabStr = BlkTxt.Text
                        SymCol.Add(CogStr)
                      End Using
                  End Select
                  ' Every exploded object is disposed, because none of them is ever added to the
                  ' database.
                  VarObj.Dispose()
                Next
              End If
            End Using
            Dim IntPnt As New Point2d
            ' A location exists only when exactly two segments were found. With any other count
            ' IntPnt keeps its default value, and SupExtPoint2d.IsValid decides.
            If LinCol.Count = 2 Then
              IntPnt = LinCol(0).IntersectPoint(LinCol(1))
            End If
            If SupExtPoint2d.IsValid(IntPnt) Then
              ' "<Auto>" stays as the point number unless a whole-number label is found.
              Dim CogPnt As String = "<Auto>"
              Dim CogEle As Double = 0
              Dim CogDes As String = ""
              ' Labels are sorted by content. A numeric label with "." becomes the elevation, a
              ' numeric label without one becomes the point number, and the rest are joined with
              ' spaces into the description. For example, "105", "23.45", "IRON", "PIN" give point
              ' 105, elevation 23.45, description "IRON PIN". For repeated numeric labels, the
              ' last one wins.
              For Each VarSym As SupExtEditor.PntLabType In SymCol
                If IsNumeric(VarSym.LabStr) Then
                  If VarSym.LabStr.Contains(".") Then
                    CogEle = DotNetSupp.GenStrings.ToDouble(VarSym.LabStr)
                  Else
                    CogPnt = VarSym.LabStr
                  End If
                Else
                  CogDes &= IIf(DotNetSupp.GenStrings.IsValid(CogDes), " ", "")
                  CogDes &= VarSym.LabStr
                End If
              Next
              Dim CogRes As New SurveyPoint
              CogRes.Point = CogPnt
              ' Northing comes from the intersection's Y and Easting from its X.
              CogRes.Northing = IntPnt.Y
              CogRes.Easting = IntPnt.X
              CogRes.Elevation = CogEle
              CogRes.RawDescription = CogDes
              CogRes.Layer = EntLay
              ObjEntCol.Add(CogRes)
              ' Only sources that produced a point are recorded for erase, so objects that failed
              ' stay in the drawing.
              RejIdsCol.Add(ObjOid)
            Else
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Object [" & SupExtObjectId.AsString(ObjOid) & "] Unable to determine point location !!!", True)
            End If
          End If
        Next
        ' The converted sources are erased only when the DELOBJ system variable is greater than
        ' zero; otherwise they are kept.
        If Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("DELOBJ") > 0 Then
          SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, RejIdsCol)
        End If
        ' A returned collection shorter than the input means at least one point was not created;
        ' the command reports it but still commits.
        If Points.Add(ObjEntCol, True, "").Count < ObjEntCol.Count Then
          SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Creating One or More Points !!!", True)
        End If
        Trans.Commit()
      End Using
    End If
  End Sub

End Module
