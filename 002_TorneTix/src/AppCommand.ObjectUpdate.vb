' Refreshes one drawing object from the instructions stored in its DSMW_UPDATE extended data. The
' value after the application name is an owner code, and a single Select Case on that code decides
' how the object is recomputed. ObjectUpdate opens the entity for write in the caller's top
' transaction, so it must run inside an open transaction and leaves committing to the caller.
' Depending on the code, it rewrites block attributes and labels, rebuilds block-definition
' contents, refills table rows from drawing contents, reshapes arcs and lines to follow handle
' blocks, or relabels leaders and dimensions. The values after the owner code carry each case's
' parameters, and FL1 forwards the update by handle to another object through a recursive call.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Partial Public Class AppCommand

#Region " OBJECT X COMMANDS "

    ''' <summary>
    ''' Object Updater
    ''' </summary>
    Public Shared Sub ObjectUpdate(ByVal ObjOid As ObjectId)

        ' An invalid or null id makes the whole call a no-op: nothing is opened and nothing is
        ' disposed.
        If ObjOid.IsValid Then

            ' Uses the transaction the caller already started instead of starting its own. The
            ' caller must have one open and is responsible for committing it, and every
            ' ObjectId.GetObject call below without an explicit transaction goes through this same
            ' outer transaction.
            Dim MyTrans As Transaction = SupExtDatabase.ActDbs().TransactionManager.TopTransaction
            Dim eEntity As Autodesk.AutoCAD.DatabaseServices.Entity
            eEntity = MyTrans.GetObject(ObjOid, OpenMode.ForWrite)

            Dim ObjOwn As String
            Dim DwgCod As String
            Dim XValues As Array
            ' The entity must carry xdata under DSMW_UPDATE, otherwise GetXDataForApplication
            ' yields Nothing and AsArray fails. Element 0 of an xdata array is the registered
            ' application name, so the payload starts at index 1.
            XValues = eEntity.GetXDataForApplication("DSMW_UPDATE").AsArray

            ' Index 1 holds the owner code that picks the case below. Indexes 2 and up hold that
            ' case's own parameters, whose count and meaning differ per code.
            ObjOwn = DirectCast(XValues(1), TypedValue).Value

            ' Codes not listed here pass through with no change, the same as the empty CLM case.
            Select Case ObjOwn

                Case "AC1"

                    ' AC1 expects exactly four values (application name, owner code, LieStr and
                    ' the RebStr template); any other count leaves the block untouched. DwgCod is
                    ' the drawing's coordinate system code, and nothing is done unless a valid one
                    ' is returned.
                    If XValues.Length = 4 Then
                        DwgCod = Project.DwgCodeGet()
                    Else
                        Exit Select
                    End If
                    If DotNetSupp.GenStrings.IsValid(DwgCod) Then
                        Dim LieStr As String = DirectCast(XValues(2), TypedValue).Value
                        Dim RebStr As String = DirectCast(XValues(3), TypedValue).Value
                        Dim BlkRef As BlockReference
                        BlkRef = eEntity
                        Dim exDic As Dictionary(Of String, String)
                        exDic = SupExtBlockRef.GetAttributes(BlkRef)

                        Dim BasLoc As Point3d
                        Dim DotLoc As Point3d
                        ' The insertion point is converted twice from the drawing's system: into
                        ' the system named by LieStr for the <X>/<Y> style placeholders, and into
                        ' "LL84" for the indexed placeholders with a comma further down.
                        BasLoc = Project.TransformPoint(DwgCod, LieStr, BlkRef.Position)
                        DotLoc = Project.TransformPoint(DwgCod, "LL84", BlkRef.Position)

                        ' For a projected target, the plain <X> and <Y> tokens get fixed-point
                        ' numbers with AppAltDec decimals. Otherwise <XD>/<YD> get the numbers and
                        ' <X>/<Y> become formatted longitude and latitude text. With AppAltDec = 3
                        ' the format is "F3", so 1234.56789 becomes "1234.568".
                        If Project.IsProjected(LieStr) Then
                            RebStr = RebStr.Replace("<X>", BasLoc.X.ToString("F" & AppSupport.AppAltDec.ToString))
                            RebStr = RebStr.Replace("<Y>", BasLoc.Y.ToString("F" & AppSupport.AppAltDec.ToString))
                        Else
                            RebStr = RebStr.Replace("<XD>", BasLoc.X.ToString("F" & AppSupport.AppAltDec.ToString))
                            RebStr = RebStr.Replace("<YD>", BasLoc.Y.ToString("F" & AppSupport.AppAltDec.ToString))
                            RebStr = RebStr.Replace("<Y>", DotNetSupp.GenFormat.FmtLatitude(BasLoc.Y, AppSupport.AppAltDec))
                            RebStr = RebStr.Replace("<X>", DotNetSupp.GenFormat.FmtLongitude(BasLoc.X, AppSupport.AppAltDec))
                        End If

                        ' Indexed placeholders carry their precision after a comma, so the loop is
                        ' skipped when the template holds no comma. Only precisions 0 to 8 are
                        ' substituted. For example, "<XDD,2>" with 12.3456 becomes "12.35" (the
                        ' "N" format also adds group separators), while "<XDD,9>" stays as typed.
                        If RebStr.Contains(",") Then
                            For I As Integer = 0 To 8
                                RebStr = RebStr.Replace("<XDD," & I.ToString() & ">", DotLoc.X.ToString("N" & I.ToString))
                                RebStr = RebStr.Replace("<YDD," & I.ToString() & ">", DotLoc.Y.ToString("N" & I.ToString))
                                RebStr = RebStr.Replace("<XDMS," & I.ToString() & ">", DotNetSupp.GenFormat.FmtLongitude(DotLoc.X, I))
                                RebStr = RebStr.Replace("<YDMS," & I.ToString() & ">", DotNetSupp.GenFormat.FmtLatitude(DotLoc.Y, I))
                            Next
                        End If

                        ' The whole attribute dictionary is written back, with only the TEXT entry
                        ' replaced, or added if it was missing.
                        exDic("TEXT") = RebStr
                        SupExtBlockRef.SetAttributes(BlkRef, exDic)

                    End If

                Case "AC2"

                    ' AC2 works on survey point blocks. Extended values with keys such as
                    ' "CODE_Northing", "CODE_Easting" or "CODE_Elevation" are recomputed by
                    ' transforming the point's location from the drawing system into the system
                    ' CODE.
                    If TypeOf eEntity Is BlockReference Then
                        DwgCod = Project.DwgCodeGet()
                        If DotNetSupp.GenStrings.IsValid(DwgCod) Then
                            Dim BlkRef As BlockReference = eEntity
                            'SurveyPoint
                            Dim ptAtt As SurveyPoint
                            ptAtt = Points.Block2Survey(BlkRef)

                            Dim exDic As Dictionary(Of String, String) = ptAtt.Extended
                            Dim nuDic As New Dictionary(Of String, Point3d)
                            Dim chDic As New Dictionary(Of String, String)

                            ' Keys without an underscore, or whose second part is not one of the
                            ' three component names, keep their values. nuDic caches one
                            ' transformation per system code, so a code used by three keys is
                            ' transformed once.
                            For Each KZP As KeyValuePair(Of String, String) In exDic
                                If KZP.Key.Contains("_") Then
                                    Dim VSp As New List(Of String)(KZP.Key.Split(CChar("_")))
                                    If Not nuDic.ContainsKey(VSp(0)) Then
                                        nuDic.Add(VSp(0), Project.TransformPoint(DwgCod, VSp(0), ptAtt.Location))
                                    End If
                                    Select Case VSp(1)
                                        ' Values are stored with the default ToString of the
                                        ' double, not with the drawing precision.
                                        Case "Northing" : chDic.Add(KZP.Key, nuDic.Item(VSp(0)).Y.ToString)
                                        Case "Easting" : chDic.Add(KZP.Key, nuDic.Item(VSp(0)).X.ToString)
                                        Case "Elevation" : chDic.Add(KZP.Key, nuDic.Item(VSp(0)).Z.ToString)
                                    End Select
                                End If
                            Next

                            ' The new values are gathered in chDic first and applied afterwards,
                            ' because assigning into exDic while enumerating it would invalidate
                            ' the enumerator.
                            For Each KZP As KeyValuePair(Of String, String) In chDic
                                exDic(KZP.Key) = chDic(KZP.Key)
                            Next
                            ptAtt.Extended = exDic
                            ' The survey point is written back through Points.Update rather than
                            ' by setting the block's attributes directly.
                            Points.Update(ptAtt)

                        End If
                    End If

                Case "CL1"

                    ' CL1 reads the dynamic properties Angle, Distance, "LabPnt X" and "LabPnt Y",
                    ' which give the chord and label point relative to the insertion point. A
                    ' missing one fails the key lookup.
                    Dim BloClnRef As BlockReference = eEntity
                    Dim exDic As Dictionary(Of String, String) = SupExtBlockRef.GetProperties(BloClnRef)
                    ' Block rotation plus the Angle property gives the chord direction. This is
                    ' converted to an azimuth so PntPolar can place the chord end Distance away
                    ' from the insertion point.
                    Dim AngRet As Double = BloClnRef.Rotation + DotNetSupp.GenStrings.ToDouble(exDic.Item("Angle"))
                    Dim AziBer As Double = DotNetSupp.GenMath.Math2Azimuth(AngRet)
                    Dim DisCur As Double = DotNetSupp.GenStrings.ToDouble(exDic.Item("Distance"))
                    Dim LabWid As Double = DotNetSupp.GenStrings.ToDouble(exDic.Item("LabPnt X"))
                    Dim LabHgt As Double = DotNetSupp.GenStrings.ToDouble(exDic.Item("LabPnt Y"))
                    Dim CurWid As Double
                    Dim CurHgt As Double
                    Dim CurBas As Point3d = BloClnRef.Position
                    Dim CurEnd As Point3d
                    CurEnd = SupExtMath.PntPolar(CurBas, AziBer, DisCur)
                    ' The label point takes the average Z of the two chord ends; for example, ends
                    ' at Z 10 and 14 give 12.
                    Dim CurElv As Double = (CurBas.Z + CurEnd.Z) * 0.5
                    Dim LabLoc As New Point3d(CurBas.X + LabWid, CurBas.Y + LabHgt, CurElv)
                    Dim CenBas As Point3d
                    Dim CenLoc As Point3d

                    ' The three world points (start, label point, end) build the ExtCurveX whose
                    ' CenPnt and templates drive the text below. The Finally disposes it however
                    ' the block rebuild ends.
                    Dim ExtCrv As New ExtCurveX(CurBas, LabLoc, CurEnd)

                    Try

                        ' Offsets are divided by the block's X and Y scale factors to get
                        ' block-definition units: with "LabPnt X" = 5 and X scale 2, CenBas.X is
                        ' 2.5. CenBas thus holds the label point and CenLoc the curve centre, both
                        ' relative to the insertion point in definition space.
                        CurWid = LabWid / BloClnRef.ScaleFactors.X
                        CurHgt = DotNetSupp.GenStrings.ToDouble(exDic.Item("LabPnt Y")) / BloClnRef.ScaleFactors.Y
                        CenBas = New Point3d(CurWid, CurHgt, BloClnRef.Position.Z)
                        CurWid = (ExtCrv.CenPnt.X - CurBas.X) / BloClnRef.ScaleFactors.X
                        CurHgt = (ExtCrv.CenPnt.Y - CurBas.Y) / BloClnRef.ScaleFactors.Y
                        CenLoc = New Point3d(CurWid, CurHgt, BloClnRef.Position.Z)
                        CurWid = (CurEnd.X - CurBas.X) / BloClnRef.ScaleFactors.X
                        CurHgt = (CurEnd.Y - CurBas.Y) / BloClnRef.ScaleFactors.Y
                        ' The block definition is edited, not the reference, so every other
                        ' reference to the same definition shows the new text too.
                        Dim BlkRec As BlockTableRecord = BloClnRef.BlockTableRecord.GetObject(OpenMode.ForWrite)

                        ' Only DBText entities are removed and any other geometry in the
                        ' definition stays, so repeated updates replace the text instead of piling
                        ' it up.
                        SupExtBlockRec.EmptyContents(BlkRec, New List(Of String)(New String() {"DBText"}))

                        Dim DbtLst As New List(Of Autodesk.AutoCAD.DatabaseServices.DBText)

                        ' The top and bottom templates are evaluated against the curve and laid
                        ' out by TextRadial between CenLoc and CenBas. The bottom call differs
                        ' only by passing 2 as its sixth argument.
                        Dim TxtStr As String = MapCommon.CrvTplEval(ExtCrv, MapDefault.LblCrvTop)
                        DbtLst.AddRange(MapCommon.TextRadial(TxtStr, CenLoc, CenBas).ToArray())
                        TxtStr = MapCommon.CrvTplEval(ExtCrv, MapDefault.LblCrvBot)
                        DbtLst.AddRange(MapCommon.TextRadial(TxtStr, CenLoc, CenBas, , , 2).ToArray())

                        For Each olaDbt As DBText In DbtLst
                            BlkRec.AppendEntity(olaDbt)
                            ' New entities appended to a definition must also be registered with
                            ' the transaction, or they are not committed with it.
                            MyTrans.AddNewlyCreatedDBObject(olaDbt, True)
                        Next

                        ' Refreshes the reference so it shows the changed definition.
                        SupExtEntity.Update(BloClnRef)
                    Finally
                        If ExtCrv IsNot Nothing Then ExtCrv.Dispose()
                    End Try

                ' CLM has no action; the object is left unchanged.
                Case "CLM"

                Case "CT1", "LT1"

                    ' CT1 and LT1 refill a segment table from every LabTagBlk insert whose own
                    ' DSMW_UPDATE owner code matches this table's code. Each such tag block must
                    ' itself carry DSMW_UPDATE xdata, since it is read without a check.
                    If TypeOf eEntity Is Table Then

                        Dim FmtStr As String = DotNetSupp.GenFormat.FormatStr(SupExtDatabase.ActDbs().Luprec)
                        Dim NewBlk As BlockReference

                        Dim SrtDic As New SortedDictionary(Of Integer, String)


                        Dim DbFilter As SelectionFilter
                        Dim FltrLuv As New List(Of TypedValue)
                        Dim PmtVlk As PromptSelectionResult

                        Dim ExdDic As Dictionary(Of String, String)

                        ' DXF group 0 restricts the selection to block inserts and group 2 to the
                        ' block name LabTagBlk. SelectAll scans the whole drawing, not just the
                        ' view.
                        FltrLuv.Add(New TypedValue(0, "INSERT"))
                        FltrLuv.Add(New TypedValue(2, "LabTagBlk"))

                        DbFilter = New SelectionFilter(FltrLuv.ToArray)

                        PmtVlk = SupExtEditor.ActEdt().SelectAll(DbFilter)

                        If PmtVlk.Status = PromptStatus.OK Then
                            For Each olaOid As ObjectId In PmtVlk.Value.GetObjectIds
                                NewBlk = olaOid.GetObject(OpenMode.ForRead)

                                Dim XData As Array
                                XData = NewBlk.GetXDataForApplication("DSMW_UPDATE").AsArray
                                Dim BlkOwn As String

                                BlkOwn = DirectCast(XData(1), TypedValue).Value
                                If BlkOwn = ObjOwn Then

                                    Dim TempOff As Integer
                                    Dim TempPos As String
                                    Dim TempStr As String
                                    Dim TempHnd As String

                                    ExdDic = SupExtBlockRef.GetAttributes(NewBlk)

                                    ' TAGATT holds a one-letter prefix plus a number, such as
                                    ' "L12". Substring(1) gives 12, which becomes the sort key so
                                    ' rows follow tag numbers, and two tags with the same number
                                    ' make Add throw. The stored value is "L12¦x,y,z¦handle", with
                                    ' ¦ separating the tag text, insertion point and the tagged
                                    ' curve's handle from XData(2).
                                    TempStr = ExdDic("TAGATT")
                                    TempPos = SupExtPoint3d.ToStringXYZ(NewBlk.Position, "")
                                    TempOff = DotNetSupp.GenStrings.ToInteger(TempStr.Substring(1))
                                    TempHnd = DirectCast(XData(2), TypedValue).Value.ToString
                                    SrtDic.Add(TempOff, TempStr & "¦" & TempPos & "¦" & TempHnd)

                                End If

                            Next
                        End If


                        Dim Ve1 As Autodesk.AutoCAD.DatabaseServices.Table
                        Ve1 = eEntity
                        ' Row 0 is the title and row 1 the column headers, so data starts at row 2
                        ' and the table needs tag count + 2 rows. With 5 tags and 4 rows, 3 rows
                        ' of height 1.0 are inserted at index 2. With 5 tags and 9 rows, 2 rows
                        ' are deleted from index 2.
                        If Ve1.Rows.Count < SrtDic.Count + 2 Then
                            Dim DefCnt As Integer = SrtDic.Count - Ve1.Rows.Count + 2
                            Ve1.InsertRows(2, 1.0, DefCnt)
                        ElseIf Ve1.Rows.Count > SrtDic.Count + 2 Then
                            Dim DelCnt As Integer = Ve1.Rows.Count - SrtDic.Count - 2
                            Ve1.DeleteRows(2, DelCnt)
                        End If
                        'Alignment of the latest added lines
                        Dim NewRow As Integer = Ve1.Rows.Count - 1
                        ' Every data row copies height, alignment, style and text height from the
                        ' last row and is then cleared. Inserted rows thus match the existing
                        ' format, and values from a previous run disappear. With no tags and two
                        ' rows, the loop is skipped.
                        For R As Integer = 2 To Ve1.Rows.Count - 1
                            Ve1.Rows(R).Height = Ve1.Rows(NewRow).Height
                            For C As Integer = 0 To Ve1.Columns.Count - 1
                                Ve1.Cells(R, C).Alignment = Ve1.Cells(NewRow, C).Alignment
                                Ve1.Cells(R, C).Style = Ve1.Cells(NewRow, C).Style
                                Ve1.Cells(R, C).TextHeight = Ve1.Cells(NewRow, C).TextHeight
                                Ve1.Cells(R, C).Value = ""
                            Next
                        Next

                        Dim VerRow As Integer = 2
                        ' Rows are filled in tag-number order starting at row 2. VerRow advances
                        ' even when a tag cannot be resolved, so that tag leaves its row blank
                        ' instead of shifting later rows.
                        For Each FreCrd As KeyValuePair(Of Integer, String) In SrtDic

                            Dim DatArr() As String = FreCrd.Value.Split(CChar("¦"))
                            Dim crdStn As Double = 0.0
                            Dim strTag As String

                            strTag = DatArr(2)

                            Dim idcNfo As ObjectId = ObjectId.Null()

                            ' The insertion point saved as text is parsed back into a point.
                            Dim LocCrd As Point3d = SupExtPoint3d.Str2P3D(DatArr(1), "XYZ")

                            ' Object snap and crossing selection act on what is displayed. Tags
                            ' whose insertion point lies outside the current view extents are
                            ' reported on the command line and skipped.
                            If SupExtExtents3d.Encloses(SupExtEditor.CurrExtents(SupExtEditor.ActEdt()), LocCrd, False) Then

                                Dim OixCrd As Point3d

                                ' A "nearest" snap from the tag's insertion point gives a point on
                                ' the tagged curve. That point is used for the fallback selection
                                ' and to pick the polyline segment.
                                OixCrd = SupExtEditor.ActEdt().Snap("_nea", LocCrd)

                                ' The stored handle is hexadecimal text, and GetObjectId throws
                                ' when no object has that handle. The Catch then looks for a
                                ' single arc, line or lightweight polyline crossing a 0.2 by 0.2
                                ' window centred on the snapped point. Zero or several hits leave
                                ' idcNfo null and the row blank.
                                Dim intVal As Integer = Integer.Parse(strTag, Globalization.NumberStyles.HexNumber)
                                Try
                                    idcNfo = SupExtDatabase.ActDbs().GetObjectId(False, New Handle(intVal), 0)
                                Catch esx As Exception
                                    Dim ptxMin As New Point3d(OixCrd.X - 0.1, OixCrd.Y - 0.1, OixCrd.Z)
                                    Dim ptxMax As New Point3d(OixCrd.X + 0.1, OixCrd.Y + 0.1, OixCrd.Z)
                                    Dim extWnd As New Extents3d(ptxMin, ptxMax)
                                    Dim FltLst As New List(Of TypedValue)
                                    FltLst.Add(New TypedValue(0, "ARC,LINE,LWPOLYLINE"))
                                    Dim SevFlt As New SelectionFilter(FltLst.ToArray)
                                    Dim ValRvp As PromptSelectionResult = SupExtEditor.ActEdt().SelectCrossingWindow(extWnd.MinPoint, extWnd.MaxPoint, SevFlt)
                                    If ValRvp.Status = PromptStatus.OK Then
                                        Dim ValLsi As New List(Of ObjectId)(ValRvp.Value.GetObjectIds)
                                        If ValLsi.Count = 1 Then
                                            idcNfo = ValLsi(0)
                                        End If
                                    End If
                                End Try

                                If idcNfo.IsValid Then

                                    Dim CurArc As New CircularArc3d

                                    Dim BaseLc As Point3d
                                    Dim LastLc As Point3d

                                    Dim ExtEtt As Autodesk.AutoCAD.DatabaseServices.Entity
                                    ExtEtt = idcNfo.GetObject(OpenMode.ForRead)
                                    ' The cases compare against the entity's short class name; a
                                    ' lightweight polyline's class is Polyline.
                                    Select Case DotNetSupp.GenStrings.SplitLast(ExtEtt.GetType.ToString(), "")
                                        Case "Arc"
                                            ' For an arc, a CircularArc3d is rebuilt through
                                            ' start, midpoint and end, so the Delta, Length and
                                            ' Radius columns can be read from it. A line keeps the
                                            ' CircularArc3d created above unchanged.
                                            Dim CurArc1 As Arc = ExtEtt
                                            BaseLc = CurArc1.StartPoint
                                            LastLc = CurArc1.EndPoint
                                            CurArc.Dispose()
                                            CurArc = New CircularArc3d(BaseLc, SupExtArc.MidPoint(CurArc1), LastLc)
                                        Case "Line"
                                            Dim CurLin As Line = ExtEtt
                                            BaseLc = CurLin.StartPoint
                                            LastLc = CurLin.EndPoint
                                        Case "Polyline"
                                            Dim PolBoa As Polyline = ExtEtt
                                            Dim ListPt As New List(Of Point3d)
                                            For L As Integer = 0 To PolBoa.NumberOfVertices - 1
                                                ListPt.Add(PolBoa.GetPoint3dAt(L))
                                            Next
                                            ' Segment returns a value for the snapped point whose
                                            ' integer part is the segment index: 2.4 gives segment
                                            ' 2, running from vertex 2 to vertex 3. On the last
                                            ' segment the end wraps to vertex 0, the closing
                                            ' segment.
                                            Dim Dblin As Double = SupExtCurve.Segment(PolBoa, OixCrd)
                                            Dim Ilin As Integer = CInt(Math.Floor(Dblin))
                                            BaseLc = ListPt(Ilin)
                                            If Ilin < ListPt.Count - 1 Then
                                                LastLc = ListPt(Ilin + 1)
                                            Else
                                                LastLc = ListPt(0)
                                            End If
                                            ' A nonzero bulge makes the segment an arc, built from
                                            ' chord and bulge, with its direction derived from the
                                            ' bulge by ArcDirFromBulge.
                                            crdStn = PolBoa.GetBulgeAt(Ilin)
                                            If crdStn <> 0 Then
                                                CurArc.Dispose()
                                                CurArc = CircularArcBy.ChordBulge(BaseLc, LastLc, crdStn, ExtCircularArc.ArcDirFromBulge(crdStn))
                                            End If
                                    End Select

                                    ' Bearing and distance always come from the chord between the
                                    ' segment's ends, for lines and arcs alike. Bearings use 0
                                    ' decimals and distances the drawing's linear precision.
                                    Dim curAzim As Double = SupExtMath.Azimuth(BaseLc, LastLc)
                                    Dim curDist As Double = SupExtMath.Distance(BaseLc, LastLc)
                                    Dim curStr1 As String = DotNetSupp.GenFormat.FmtBearing(curAzim, 0)
                                    Dim curStr2 As String = Format(curDist, FmtStr)
                                    ' Each column's content is chosen by its header text in row 1,
                                    ' compared in upper case, in English or Spanish. An unknown
                                    ' header clears the cell.
                                    For C As Integer = 0 To Ve1.Columns.Count - 1
                                        Dim curHgr As String = Ve1.Cells(1, C).TextString
                                        Select Case curHgr.ToUpper
                                            Case "LINE", "CURVE", "LÍNEA", "CURVA" : Ve1.Cells(VerRow, C).Value = DatArr(0)
                                            Case "BEARING", "RUMBO", "COJINETE" : Ve1.Cells(VerRow, C).Value = curStr1
                                            Case "DISTANCE", "CHORD", "DISTANCIA" : Ve1.Cells(VerRow, C).Value = curStr2
                                            Case "DELTA" : Ve1.Cells(VerRow, C).Value = DotNetSupp.GenFormat.FmtDmsAng(DotNetSupp.GenDouble.ToDegrees(ExtCircularArc.InteriorAngle(CurArc)))
                                            Case "LENGTH", "LONGITUD" : Ve1.Cells(VerRow, C).Value = Format(ExtCircularArc.ArcLength2D(CurArc), FmtStr)
                                            Case "RADIUS", "RADIO" : Ve1.Cells(VerRow, C).Value = Format(CurArc.Radius, FmtStr)
                                            Case Else : Ve1.Cells(VerRow, C).Value = ""
                                        End Select
                                    Next
                                    ' The temporary arc is disposed once its values are read.
                                    ' Cases that rebuilt it disposed the earlier instance before
                                    ' replacing it.
                                    CurArc.Dispose()

                                End If
                            Else
                                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Unable to snap to point outside viewport !!!", True)
                            End If
                            VerRow += 1
                        Next
                    End If

                ' DD1 labels a line block from its Angle and Distance dynamic properties; a block
                ' with no dynamic properties is left unchanged.
                Case "DD1"

                    Dim BloClnRef As BlockReference = eEntity
                    Dim atDic As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(BloClnRef)
                    Dim exDic As Dictionary(Of String, String) = SupExtBlockRef.GetProperties(BloClnRef)

                    If exDic.Count > 0 Then

                        Dim AngRet As Double = BloClnRef.Rotation + DotNetSupp.GenStrings.ToDouble(exDic.Item("Angle"))
                        Dim AziBer As Double = DotNetSupp.GenMath.Math2Azimuth(AngRet)
                        Dim DisCur As Double = DotNetSupp.GenStrings.ToDouble(exDic.Item("Distance"))

                        Dim TxtTop As String = MapDefault.LblLinTop
                        Dim TxtBot As String = MapDefault.LblLinBot
                        ' Templates may hold [BR,n], [HD,n], [NA,n] and [SA,n], with n from 0 to 8
                        ' giving the decimals; Contains(D.ToString) skips precisions whose digit
                        ' does not appear. For example, "[HD,2]" with Distance 12.3456 uses format
                        ' "0.00" and becomes "12.35". Only the top line replaces spaces in the
                        ' bearing with GenBrgSpc.
                        For D As Integer = 0 To 8
                            If TxtTop.Contains(D.ToString) Then
                                If TxtTop.Contains("[BR,") Then TxtTop = TxtTop.Replace("[BR," & D.ToString & "]", DotNetSupp.GenFormat.FmtBearing(AziBer, D).Replace(" ", MapDefault.GenBrgSpc))
                                If TxtTop.Contains("[HD,") Then TxtTop = TxtTop.Replace("[HD," & D.ToString & "]", DisCur.ToString("0." & StrDup(D, "0")))
                                If TxtTop.Contains("[NA,") Then TxtTop = TxtTop.Replace("[NA," & D.ToString & "]", DotNetSupp.GenFormat.FmtDmsAng(AziBer, D))
                                If TxtTop.Contains("[SA,") Then TxtTop = TxtTop.Replace("[SA," & D.ToString & "]", DotNetSupp.GenFormat.FmtDmsAng(DotNetSupp.GenMath.AzimuthSouth(AziBer), D))
                            End If
                            If TxtBot.Contains(D.ToString) Then
                                If TxtBot.Contains("[BR,") Then TxtBot = TxtBot.Replace("[BR," & D.ToString & "]", DotNetSupp.GenFormat.FmtBearing(AziBer, D))
                                If TxtBot.Contains("[HD,") Then TxtBot = TxtBot.Replace("[HD," & D.ToString & "]", DisCur.ToString("0." & StrDup(D, "0")))
                                If TxtBot.Contains("[NA,") Then TxtBot = TxtBot.Replace("[NA," & D.ToString & "]", DotNetSupp.GenFormat.FmtDmsAng(AziBer, D))
                                If TxtBot.Contains("[SA,") Then TxtBot = TxtBot.Replace("[SA," & D.ToString & "]", DotNetSupp.GenFormat.FmtDmsAng(DotNetSupp.GenMath.AzimuthSouth(AziBer), D))
                            End If
                        Next

                        ' Results go to the TOPLINE and BOTLINE attributes; the rest of the
                        ' attribute dictionary is written back as read.
                        atDic("TOPLINE") = TxtTop
                        atDic("BOTLINE") = TxtBot
                        SupExtBlockRef.SetAttributes(BloClnRef, atDic)
                        ' When LblTxtOri is set, the attributes are then reoriented through
                        ' AttrOrient.
                        If MapDefault.LblTxtOri Then
                            SupExtBlockRef.AttrOrient(BloClnRef)
                        End If

                    End If

                ' FLO reads a second application, DSMW_FEALNKOFS, and does nothing without it or
                ' when its version entry is not "1.0". Layout: [2] offset type, [3] count, then
                ' one triple per offset of distance, elevation and the hex handle of the linked
                ' object. With a count of 2, the triples sit at indexes 4-6 and 7-9.
                Case "FLO"

                    'Curve offset with info
                    Dim FnyV1 As Array
                    Dim FnyRb As ResultBuffer = eEntity.GetXDataForApplication("DSMW_FEALNKOFS")
                    If FnyRb IsNot Nothing Then FnyV1 = FnyRb.AsArray
                    If FnyV1 IsNot Nothing Then
                        Dim XCrv As Curve = eEntity
                        If DirectCast(FnyV1(1), TypedValue).Value = "1.0" Then
                            Dim TipOfs As String = DirectCast(FnyV1(2), TypedValue).Value
                            Dim OfsCnt As Integer = DirectCast(FnyV1(3), TypedValue).Value
                            Dim IndStr As Integer = 4
                            For C As Integer = 1 To OfsCnt
                                Dim OfsDst As Double = DirectCast(FnyV1(IndStr + 0), TypedValue).Value
                                Dim OfsElv As Double = DirectCast(FnyV1(IndStr + 1), TypedValue).Value
                                Dim ObjStr As String = DirectCast(FnyV1(IndStr + 2), TypedValue).Value.ToString
                                Dim IntOid As Long = Integer.Parse(ObjStr, Globalization.NumberStyles.HexNumber)
                                ' A handle parsing to 0 marks an entry with no linked object; it
                                ' only advances the index.
                                If IntOid > 0 Then
                                    Dim SecOid As ObjectId = SupExtDatabase.ActDbs().GetObjectId(False, New Handle(IntOid), 0)
                                    Dim CurForPar As Entity = SecOid.GetObject(OpenMode.ForRead)
                                    ' Offsets of the curve are created for this triple. Anything
                                    ' but exactly one result sends every created id to DelLst. A
                                    ' single result takes color, layer and linetype from the
                                    ' linked object and is paired with that object's id in SwpDic.
                                    Dim OfsCrv As List(Of ObjectId) = SupExtCurve.Offsets(XCrv, TipOfs, OfsDst, OfsElv)
                                    If OfsCrv.Count <> 1 Then
                                        DelLst.AddRange(OfsCrv.ToArray)
                                    Else
                                        Dim CurOff As Curve = OfsCrv(0).GetObject(OpenMode.ForWrite)
                                        CurOff.Color = CurForPar.Color
                                        CurOff.LayerId = CurForPar.LayerId
                                        CurOff.LinetypeId = CurForPar.LinetypeId
                                        SwpDic.Add(SecOid, OfsCrv(0))
                                    End If
                                End If

                                IndStr += 3
                            Next
                        End If
                    End If

                ' FL1 holds in XValues(2) the hex handle of another object and runs the whole
                ' update on that object instead; this entity itself is not changed.
                Case "FL1"

                    Dim RefStr As String = DirectCast(XValues(2), TypedValue).Value.ToString
                    Dim IntOid As Long = Integer.Parse(RefStr, Globalization.NumberStyles.HexNumber)
                    Dim RefOid As ObjectId = SupExtDatabase.ActDbs().GetObjectId(False, New Handle(IntOid), 0)
                    ObjectUpdate(RefOid)

                ' FU1 updates fields: for a block reference, each attribute containing fields; for
                ' any other entity, its own fields.
                Case "FU1"

                    If TypeOf eEntity Is BlockReference Then
                        Dim BlkTre As BlockReference = eEntity
                        Try
                            ' Each attribute reference is opened for write through the top
                            ' transaction and disposed in the inner Finally before the next one.
                            For Each AttRev As ObjectId In BlkTre.AttributeCollection
                                Dim AttRef As AttributeReference = AttRev.GetObject(OpenMode.ForWrite)
                                Try
                                    If AttRef.HasFields Then
                                        SupExtText.FieldUpdate(AttRef)
                                    End If
                                Finally
                                    If AttRef IsNot Nothing Then AttRef.Dispose()
                                End Try
                            Next
                        Finally
                            If BlkTre IsNot Nothing Then BlkTre.Dispose()
                        End Try
                    Else
                        If eEntity.HasFields Then
                            SupExtText.FieldUpdate(eEntity)
                        End If
                    End If

                ' LC1 and LS1 rewrite the MText of a leader. The text starts as "???" and stays
                ' that way when LS1 finds nothing to label.
                Case "LC1", "LS1"

                    Dim LeaVal As String = "???"
                    Dim LeaLoc As Leader = eEntity
                    Dim LeaEnd As Point3d = LeaLoc.StartPoint

                    Select Case ObjOwn
                        Case "LC1"
                            LeaVal = MapDefault.LblLeaCrd
                            ' LC1 fills [NC,n], [EC,n] and [ZC,n] with the Y, X and Z of the
                            ' leader's start point in fixed format, with n decimals from 0 to 8;
                            ' "[EC,2]" with X = 5.678 becomes "5.68".
                            For I As Integer = 0 To 8
                                LeaVal = LeaVal.Replace("[NC," & I.ToString & "]", LeaEnd.Y.ToString("f" & I.ToString))
                                LeaVal = LeaVal.Replace("[EC," & I.ToString & "]", LeaEnd.X.ToString("f" & I.ToString))
                                LeaVal = LeaVal.Replace("[ZC," & I.ToString & "]", LeaEnd.Z.ToString("f" & I.ToString))
                            Next
                        Case "LS1"
                            ' The leader is erased temporarily so the center, midpoint and
                            ' endpoint snaps at its start point land on the geometry it points to
                            ' and not on the leader itself; it is then restored. The comparisons
                            ' with New Point3d below treat a result at the origin as no snap
                            ' found.
                            LeaLoc.Erase(True)
                            Dim CenPnt As Point3d = SupExtEditor.GetOsnap(SupExtEditor.ActEdt(), LeaEnd, "_CEN", True)
                            Dim MidPnt As Point3d = SupExtEditor.GetOsnap(SupExtEditor.ActEdt(), LeaEnd, "_MID", True)
                            Dim TanPnt As Point3d = SupExtEditor.GetOsnap(SupExtEditor.ActEdt(), LeaEnd, "_END", True)
                            LeaLoc.Erase(False)
                            If Not MidPnt.Equals(New Point3d) Then
                                If Not TanPnt.Equals(New Point3d) Then
                                    ' With no center, the target is a line. LinLoc lies twice the
                                    ' end-to-mid distance from the end through the midpoint, which
                                    ' is the other end of the segment. The label is skipped if the
                                    ' leader points exactly at the average of the three snap
                                    ' points.
                                    If CenPnt.Equals(New Point3d) Then
                                        Dim LinLoc As Point3d = SupExtMath.PntPolar(TanPnt, SupExtMath.Azimuth(TanPnt, MidPnt), SupExtMath.Distance(TanPnt, MidPnt) * 2)
                                        Dim Poi3d As Point3d() = New Point3d() {MidPnt, TanPnt, CenPnt}
                                        Dim PtsLst As New List(Of Point3d)(Poi3d)
                                        If Not SupExtMath.PntEqual(LeaEnd, SupExtPoint3d.Average(PtsLst)) Then
                                            LeaVal = MapCommon.LinTplEval(LinLoc, TanPnt, MapDefault.LblLeaLin)
                                        End If
                                    Else
                                        ' With a center, the target is an arc. IntAng is the angle
                                        ' at the center between the midpoint and end point. CurCnt
                                        ' is the midpoint rotated by that angle around the center,
                                        ' at the same radius, in the direction chosen by the
                                        ' Clockwise test. It becomes the first of the three points
                                        ' passed to ExtCurveX.
                                        Dim CurCnt As Point3d = Point3d.Origin
                                        Dim IntAng As Double = SupExtMath.AngleInt(CenPnt, MidPnt, TanPnt)
                                        Dim BasAzm As Double = SupExtMath.Azimuth(CenPnt, MidPnt) + 360
                                        Dim LasAzm As Double = SupExtMath.Azimuth(CenPnt, TanPnt) + 360
                                        Dim Poi3d As Point3d() = New Point3d() {MidPnt, TanPnt, CenPnt}
                                        Dim PtsLst As New List(Of Point3d)(Poi3d)
                                        If SupExtPoint3d.Clockwise(PtsLst) Then
                                            CurCnt = SupExtMath.PntPolar(CenPnt, BasAzm - IntAng, SupExtMath.Distance(CenPnt, MidPnt))
                                        Else
                                            CurCnt = SupExtMath.PntPolar(CenPnt, BasAzm + IntAng, SupExtMath.Distance(CenPnt, MidPnt))
                                        End If
                                        Dim ExtCrv As New ExtCurveX(CurCnt, MidPnt, TanPnt)
                                        LeaVal = MapCommon.CrvTplEval(ExtCrv, MapDefault.LblLeaCrv)
                                        ExtCrv.Dispose()
                                    End If
                                End If
                            End If
                    End Select

                    ' Annotation must refer to an MText, since it is opened and used as one
                    ' directly.
                    Dim LevOid As ObjectId = LeaLoc.Annotation
                    Dim MulTxt As MText = LevOid.GetObject(OpenMode.ForWrite)
                    MulTxt.Contents = LeaVal

                ' LL1 builds a linetype legend table. XValues(2) is the prefix of the sample block
                ' names, XValues(3) the scale passed to each Example cell, and XValues(4) the
                ' linetype scale of the sample lines.
                Case "LL1"

                    If TypeOf eEntity Is Table Then
                        ' ALIGNMENT LINE TYPES
                        Dim TblLin As Table = eEntity
                        Dim LayPre As String = DirectCast(XValues(2), TypedValue).Value
                        Dim CsiFac As Single = DirectCast(XValues(3), TypedValue).Value
                        Dim CsiSpc As Single = DirectCast(XValues(4), TypedValue).Value
                        Dim BlkDic As Dictionary(Of String, String)
                        BlkDic = SupExtDatabase.BlockCommentDict(SupExtDatabase.ActDbs())
                        Dim LinDic As Dictionary(Of String, String)
                        LinDic = SupExtDatabase.LtypeCommentDict(SupExtDatabase.ActDbs())
                        Dim BlkRec As BlockTableRecord
                        BlkRec = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), OpenMode.ForWrite)
                        Dim LinLst As New SortedDictionary(Of String, String)
                        ' Every model-space entity adds its linetype name, with ByLayer resolved
                        ' to the layer's linetype. The SortedDictionary keeps one entry per name
                        ' in sorted order, and each name must exist in LinDic or the lookup
                        ' throws.
                        For Each EntOid As ObjectId In BlkRec
                            Dim CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity
                            CurEnt = EntOid.GetObject(OpenMode.ForRead)
                            Dim NamLin As String = CurEnt.Linetype
                            If NamLin.ToUpper = "BYLAYER" Then
                                Dim CurLay As LayerTableRecord = CurEnt.LayerId.GetObject(OpenMode.ForRead)
                                Dim LayLin As LinetypeTableRecord = CurLay.LinetypeObjectId.GetObject(OpenMode.ForRead)
                                NamLin = LayLin.Name
                            End If
                            If Not LinLst.ContainsKey(NamLin) Then
                                LinLst.Add(NamLin, LinDic(NamLin))
                            End If
                        Next

                        ' A "ByLayer" entry is removed so it gets no legend row.
                        LinLst.Remove("ByLayer")

                        Dim BlkTab As BlockTable
                        BlkTab = SupExtDatabase.ActDbs.BlockTableId.GetObject(OpenMode.ForWrite)
                        For Each CurTyp As KeyValuePair(Of String, String) In LinLst
                            ' Each linetype gets a block named prefix plus linetype name in upper
                            ' case, holding one 10-unit line from (0,0) to (10,0) in that linetype
                            ' at CsiSpc linetype scale. An existing block is emptied and redrawn,
                            ' so a changed CsiSpc takes effect on the next update.
                            Dim BlkNam As String = LayPre.ToUpper & CurTyp.Key.ToUpper
                            If Not BlkTab.Has(BlkNam) Then
                                Dim BlkId As ObjectId = SupExtDatabase.BlockAdd(SupExtDatabase.ActDbs(), BlkNam)
                                Dim BlkRcn As BlockTableRecord = BlkId.GetObject(OpenMode.ForWrite)
                                Dim LinEtt As Line = SupExtBlockRec.AddLine(BlkRcn, 0, 0, 10, 0).GetObject(OpenMode.ForWrite)
                                LinEtt.Linetype = CurTyp.Key
                                LinEtt.LinetypeScale = CsiSpc
                            Else
                                Dim BlkRcn As BlockTableRecord = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs(), BlkNam, OpenMode.ForWrite)
                                SupExtBlockRec.EmptyContents(BlkRcn)
                                Dim LinEtt As Line = SupExtBlockRec.AddLine(BlkRcn, 0, 0, 10, 0).GetObject(OpenMode.ForWrite)
                                LinEtt.Linetype = CurTyp.Key
                                LinEtt.LinetypeScale = CsiSpc
                            End If
                        Next

                        ' The data area is resized to one row per linetype and filled from
                        ' FirstRow, matching columns by Name. Block names are case-insensitive in
                        ' AutoCAD, so the unconverted prefix and name in the Example cell find the
                        ' upper-case block.
                        SupExtTable.SetDataRowCount(TblLin, LinLst.Count)

                        Dim G As Integer = SupExtTable.FirstRow(TblLin)
                        For Each CurLin As KeyValuePair(Of String, String) In LinLst
                            For C As Integer = 0 To TblLin.Columns.Count - 1
                                Dim DbCol As Column = TblLin.Columns.Item(C)
                                Select Case DbCol.Name
                                    Case "Example" : SupExtTable.SetBlock(TblLin, G, C, LayPre & CurLin.Key, CsiFac)
                                    Case "Name" : TblLin.Cells(G, C).Value = CurLin.Key
                                    Case "Description" : TblLin.Cells(G, C).Value = CurLin.Value
                                End Select
                            Next
                            G += 1
                        Next

                        ' Recomputes the table layout after the cells and blocks change.
                        TblLin.GenerateLayout()

                    End If

                ' PLG makes an arc or a line follow handle blocks whose references are stored in
                ' its own xdata; the object class decides which xdata layout is read.
                Case "PLG"

                    If ObjOid.ObjectClass.Name = "AcDbArc" Then
                        Dim CurArc As Arc = ObjOid.GetObject(OpenMode.ForWrite)
                        Try
                            'Circle Control
                            Dim ObjVal As Array = eEntity.GetXDataForApplication("DSMW_UPDATE").AsArray()
                            Dim GluSta As String = DirectCast(ObjVal(2), TypedValue).Value
                            ' Indexes 3, 4 and 5 reference the base, middle and end handle blocks.
                            ' If any reference is invalid, the points keep their default value and
                            ' the IsValid checks below decide whether anything changes.
                            Dim OidBas As ObjectId = SupExtObjectId.ObjMix2Oid(DirectCast(ObjVal(3), TypedValue).Value)
                            Dim OidMid As ObjectId = SupExtObjectId.ObjMix2Oid(DirectCast(ObjVal(4), TypedValue).Value)
                            Dim OidEnd As ObjectId = SupExtObjectId.ObjMix2Oid(DirectCast(ObjVal(5), TypedValue).Value)
                            Dim RefBas As Point3d
                            Dim RefMid As Point3d
                            Dim RefEnd As Point3d
                            If OidBas.IsValid AndAlso OidMid.IsValid AndAlso OidEnd.IsValid Then
                                Dim BlrBas As BlockReference = OidBas.GetObject(OpenMode.ForRead)
                                RefBas = BlrBas.Position
                                Dim BlrMid As BlockReference = OidMid.GetObject(OpenMode.ForRead)
                                ' RefEnd takes the middle block's position and RefMid the end
                                ' block's. In the CircularArc3d call below, the arc therefore runs
                                ' from the base block through the middle block to the end block.
                                RefEnd = BlrMid.Position
                                Dim BlrEnd As BlockReference = OidEnd.GetObject(OpenMode.ForRead)
                                RefMid = BlrEnd.Position
                            End If
                            If SupExtPoint3d.IsValid(RefBas) AndAlso SupExtPoint3d.IsValid(RefEnd) AndAlso SupExtPoint3d.IsValid(RefMid) Then
                                Dim CurCrc As New CircularArc3d(SupExtPoint3d.Flattened(RefBas, 0),
                                                                SupExtPoint3d.Flattened(RefEnd, 0),
                                                                SupExtPoint3d.Flattened(RefMid, 0))
                                Dim NEadjAng As Double
                                Try
                                    ' CircularArc3d measures its angles from its ReferenceVector,
                                    ' while Arc angles are measured from the x axis of the plane
                                    ' through the center with that normal. Adding the reference
                                    ' vector's angle on that plane converts one to the other; for
                                    ' example, a reference vector at 0.5 rad and a start angle of
                                    ' 0.2 give StartAngle 0.7.
                                    NEadjAng = CurCrc.ReferenceVector.AngleOnPlane(New Plane(CurCrc.Center, CurCrc.Normal))
                                    CurArc.Center = CurCrc.Center
                                    CurArc.Normal = CurCrc.Normal
                                    CurArc.StartAngle = CurCrc.StartAngle + NEadjAng
                                    CurArc.EndAngle = CurCrc.EndAngle + NEadjAng
                                    CurArc.Radius = CurCrc.Radius
                                Finally
                                    If CurCrc IsNot Nothing Then CurCrc.Dispose()
                                End Try
                            End If
                        Finally
                            If CurArc IsNot Nothing Then CurArc.Dispose()
                        End Try
                    ElseIf ObjOid.ObjectClass.Name = "AcDbLine" Then
                        ' For a line, indexes 2 and 3 reference the start and end handle blocks.
                        ' Their positions become the line's endpoints only when both references
                        ' are valid.
                        Dim CurLin As Line = ObjOid.GetObject(OpenMode.ForWrite)
                        Try
                            Dim ObjVal As Array = eEntity.GetXDataForApplication("DSMW_UPDATE").AsArray()
                            Dim OidBas As ObjectId = SupExtObjectId.ObjMix2Oid(DirectCast(ObjVal(2), TypedValue).Value)
                            Dim OidEnd As ObjectId = SupExtObjectId.ObjMix2Oid(DirectCast(ObjVal(3), TypedValue).Value)
                            Dim RefBas As Point3d
                            Dim RefEnd As Point3d
                            If OidBas.IsValid AndAlso OidEnd.IsValid Then
                                Dim BlrBas As BlockReference = OidBas.GetObject(OpenMode.ForRead)
                                RefBas = BlrBas.Position
                                Dim BlrEnd As BlockReference = OidEnd.GetObject(OpenMode.ForRead)
                                RefEnd = BlrEnd.Position
                            End If
                            If SupExtPoint3d.IsValid(RefBas) AndAlso SupExtPoint3d.IsValid(RefEnd) Then
                                CurLin.StartPoint = RefBas
                                CurLin.EndPoint = RefEnd
                            End If
                        Finally
                            If CurLin IsNot Nothing Then CurLin.Dispose()
                        End Try
                    End If

                ' PT1 lists a point group in a table. XValues(2) names an optional alignment,
                ' XValues(3) the group, and XValues(4) the title template, whose [AliNam] token
                ' receives the alignment name.
                Case "PT1"

                    If TypeOf eEntity Is Table Then
                        Dim TblRef As Table = eEntity
                        Dim Aliref As String = DirectCast(XValues(2), TypedValue).Value
                        Dim Grupo As String = DirectCast(XValues(3), TypedValue).Value
                        Dim FmtDwg As String = DirectCast(XValues(4), TypedValue).Value
                        Dim NumFmt As String = DotNetSupp.GenFormat.FormatStr(SupExtDatabase.ActDbs().Luprec)
                        Dim StaSta As Double = 0.0
                        Dim StaOff As Double = 0.0
                        Dim StaMsk As String = MapDefault.AliStaFmt
                        Dim Listpt As List(Of SurveyPoint)
                        Dim Aliobj As ObjectId = ObjectId.Null
                        'Look for the planimetric alignment
                        If DotNetSupp.GenStrings.IsValid(Aliref) Then
                            Dim aliAtt As Alignments.AlignInfo = Alignments.GetInfo(Aliref)
                            Aliobj = aliAtt.HorOid
                        End If
                        'Fill up table lines
                        Listpt = Points.GetGroup(Grupo)
                        ' The table gets two header rows plus one row per point, so 10 points give
                        ' 12 rows. Rows 3 and later copy height, alignment and text height from
                        ' row 2, the first data row.
                        TblRef.SetSize(Listpt.Count + 2, TblRef.Columns.Count)
                        For Lin As Integer = 3 To TblRef.Rows.Count - 1
                            TblRef.Rows(Lin).Height = TblRef.Rows(2).Height
                            For Col As Integer = 0 To TblRef.Columns.Count - 1
                                TblRef.Cells(Lin, Col).Alignment = TblRef.Cells(2, Col).Alignment
                                TblRef.Cells(Lin, Col).TextHeight = TblRef.Cells(2, Col).TextHeight
                            Next
                        Next
                        TblRef.Cells(0, 0).Value = FmtDwg.Replace("[AliNam]", Aliref)
                        Dim CurLin As Integer = 2
                        For Each pt1 As SurveyPoint In Listpt
                            ' Station and offset are computed only when the alignment was found;
                            ' otherwise the STATION and OFFSET columns are blank.
                            If Aliobj.IsValid Then
                                Alignments.StationOffset(Aliobj, pt1.Northing, pt1.Easting, StaSta, StaOff)
                            End If
                            For Col As Integer = 0 To TblRef.Columns.Count - 1
                                Dim CurHgr As String = TblRef.Cells(1, Col).TextString
                                Select Case CurHgr.ToUpper
                                    Case "POINT", "PUNTO" : TblRef.Cells(CurLin, Col).Value = pt1.Point
                                    Case "NORTH", "NORTHING", "NORTE" : TblRef.Cells(CurLin, Col).Value = pt1.Northing.ToString(NumFmt)
                                    Case "EAST", "EASTING", "ESTE" : TblRef.Cells(CurLin, Col).Value = pt1.Easting.ToString(NumFmt)
                                    Case "ELEV", "ELEVATION", "ELEVACIÓN" : TblRef.Cells(CurLin, Col).Value = pt1.Elevation.ToString(NumFmt)
                                    Case "DESCRIPTION", "DESCRIPCIÓN" : TblRef.Cells(CurLin, Col).Value = pt1.RawDescription
                                    Case "STATION", "ESTACIÓN" : TblRef.Cells(CurLin, Col).Value = IIf(Aliobj.IsValid, StaSta.ToString(StaMsk), "")
                                    Case "OFFSET", "COMPENSAR" : TblRef.Cells(CurLin, Col).Value = IIf(Aliobj.IsValid, StaOff.ToString(NumFmt), "")
                                    ' Latitude and longitude columns are matched but not written,
                                    ' so whatever those cells already hold is kept.
                                    Case "LATITUDE", "LATITUD"
                                    Case "LONGITUDE", "LONGITUD"
                                    Case Else
                                        TblRef.Cells(CurLin, Col).Value = ""
                                End Select
                            Next
                            CurLin += 1
                        Next
                        TblRef.GenerateLayout()
                    End If

                ' SA1 places a slope arrow on the surface named by the block's SURNAM extended
                ' value. An elevation of -32767 or lower is treated as no surface under the label.
                Case "SA1"

                    Dim LabRef As BlockReference = eEntity
                    Dim LabAng As Double = LabRef.Rotation
                    Dim LabDic As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(LabRef)
                    Dim XdaDic As Dictionary(Of String, String) = SupExtEntity.GetExtended(LabRef)
                    Dim SurNam As String = XdaDic("SURNAM")
                    Dim SurElv As Double = Surfaces.ElevAtPoint(LabRef.Position, SurNam)

                    If SurElv > -32767 Then

                        LabRef.Position = New Point3d(LabRef.Position.X, LabRef.Position.Y, SurElv)
                        Dim MinSlp As Double
                        Dim StpAng As Double

                        MinSlp = Double.MaxValue
                        StpAng = 0
                        Dim PosPnt As Point3d
                        Dim SlpPnt As Point3d
                        Dim SlpPrc As Double
                        ' Samples the surface 2 units from the label for StpAng 0, 3, … 360 (121
                        ' samples) and keeps the lowest grade. The arrow is then turned to the
                        ' angle from that sample toward the label, and the grade is written with
                        ' one decimal, so -4.26 becomes "-4.3%".
                        Do
                            PosPnt = SupExtMath.PntPolar(LabRef.Position, StpAng, 2)
                            SurElv = Surfaces.ElevAtPoint(PosPnt, SurNam)
                            PosPnt = New Point3d(PosPnt.X, PosPnt.Y, SurElv)
                            SlpPrc = SupExtMath.GradePerc(LabRef.Position, PosPnt)
                            If SlpPrc < MinSlp Then
                                SlpPnt = PosPnt
                                MinSlp = SlpPrc
                            End If
                            StpAng += 3
                        Loop While StpAng <= 360
                        LabAng = SupExtMath.AngleMath(SlpPnt, LabRef.Position)
                        LabDic("LABEL") = Format(MinSlp, "0.0") & "%"

                    Else

                        ' Off the surface, the block drops to Z = 0 and its rotation is set to 0.
                        ' LabAng still holds the original rotation, so the rotation below turns it
                        ' back to that angle; only the elevation and label text change.
                        LabRef.Position = SupExtPoint2d.To3D(SupExtPoint3d.To2D(LabRef.Position))
                        LabRef.Rotation = 0
                        LabDic("LABEL") = "????"

                    End If

                    ' The rotation is applied as a transformation about the insertion point by the
                    ' difference between the target angle and the current rotation, so attribute
                    ' references turn with the block.
                    Dim DeltaAng As Double = LabAng - LabRef.Rotation
                    LabRef.TransformBy(Matrix3d.Rotation(DeltaAng, New Vector3d(0, 0, 1), LabRef.Position))
                    SupExtBlockRef.SetAttributes(LabRef, LabDic)
                    If MapDefault.LblTxtOri Then
                        SupExtBlockRef.AttrOrient(LabRef)
                    End If

                ' SE1 is a spot elevation label on the surface named by SURNAM. COLOPT holds three
                ' color indexes for negative, zero and positive values; "1,3,5" colors -2 with 1
                ' and 7.5 with 5.
                Case "SE1"

                    Dim LabRef As BlockReference = eEntity
                    Dim LabDic As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(LabRef)
                    Dim XdaDic As Dictionary(Of String, String) = SupExtEntity.GetExtended(LabRef)
                    Dim SurNam As String = XdaDic("SURNAM")
                    Dim ColOpt As String = XdaDic("COLOPT")

                    Dim SurElv As Double = Surfaces.ElevAtPoint(LabRef.Position, SurNam)

                    If SurElv > -32767 Then
                        LabRef.Position = New Point3d(LabRef.Position.X, LabRef.Position.Y, SurElv)
                        ' ZVALUE is formatted with SurSptFmt. With no surface value it shows
                        ' "????", and position and color stay as they were.
                        LabDic("ZVALUE") = SurElv.ToString(MapDefault.SurSptFmt)
                        Dim ArrCol As String() = ColOpt.Split(CChar(","))
                        If SurElv < 0 Then LabRef.ColorIndex = DotNetSupp.GenStrings.ToInteger(ArrCol(0))
                        If SurElv > 0 Then LabRef.ColorIndex = DotNetSupp.GenStrings.ToInteger(ArrCol(2))
                        If SurElv = 0 Then LabRef.ColorIndex = DotNetSupp.GenStrings.ToInteger(ArrCol(1))
                    Else
                        LabDic("ZVALUE") = "????"
                    End If

                    SupExtBlockRef.SetAttributes(LabRef, LabDic)

                    ' The dynamic block's Visibility state follows the sign of the elevation. With
                    ' no surface value, SurElv is -32767 or lower, so the state becomes
                    ' "Negative".
                    Dim SetStr As String = "Zero"
                    If SurElv < 0 Then SetStr = "Negative"
                    If SurElv > 0 Then SetStr = "Positive"
                    Dim LadDic As New Dictionary(Of String, String)
                    LadDic.Add("Visibility", SetStr)
                    SupExtBlockRef.SetProperties(LabRef, LadDic)

                ' SL1 rewrites an aligned dimension's text from its two extension-line points
                ' through the slope template.
                Case "SL1"

                    Dim SlpDim As Autodesk.AutoCAD.DatabaseServices.AlignedDimension = eEntity
                    Dim StrPnt As Point3d = SlpDim.XLine1Point
                    Dim EndPnt As Point3d = SlpDim.XLine2Point
                    SlpDim.DimensionText = MapCommon.SlpTplEval(StrPnt, EndPnt, MapDefault.LblSlpTpl)

                ' SO1 labels station and offset along the alignment referenced by XValues(2). A
                ' block uses its insertion point and a multileader the first vertex of its first
                ' leader line; any other entity keeps the origin as position.
                Case "SO1"

                    Dim AliRev As Object = DirectCast(XValues(2), TypedValue).Value
                    Dim AliOid As ObjectId
                    AliOid = SupExtObjectId.ObjMix2Oid(AliRev)
                    Dim CurPos As Point3d = New Point3d
                    Dim CurStp As String
                    If TypeOf eEntity Is BlockReference Then
                        Dim OtxRef As BlockReference = eEntity
                        CurPos = OtxRef.Position
                    ElseIf TypeOf eEntity Is MLeader Then
                        Dim OtxRef As MLeader = eEntity
                        CurPos = OtxRef.GetVertex(0, 0)
                    End If
                    Dim SnaSta As Double
                    Dim SnaOff As Double
                    ' StationOffset takes northing (Y) before easting (X); when it returns False,
                    ' nothing is changed.
                    If Alignments.StationOffset(AliOid, CurPos.Y, CurPos.X, SnaSta, SnaOff) Then
                        CurStp = SnaSta.ToString(MapDefault.AliStaFmt)
                        Dim CurOff As String = SnaOff.ToString(DotNetSupp.GenFormat.FormatStr(SupExtDatabase.ActDbs().Luprec))
                        If TypeOf eEntity Is BlockReference Then
                            Dim OtxRef As BlockReference = eEntity
                            Dim OtxAtt As Dictionary(Of String, String)
                            OtxAtt = SupExtBlockRef.GetAttributes(OtxRef)
                            OtxAtt("STATION") = CurStp
                            OtxAtt("OFFSET") = CurOff
                            SupExtBlockRef.SetAttributes(OtxRef, OtxAtt)
                        ElseIf TypeOf eEntity Is MLeader Then
                            Dim LidRef As MLeader = eEntity
                            Dim DirFmt As String = MapDefault.AliLeaFmt
                            For I As Integer = 0 To 8
                                ' [ST,n] uses a custom format with a literal plus sign, so 1234.5
                                ' with n = 1 becomes "12+34.5"; [OF,n] gives plain decimals.
                                DirFmt = DirFmt.Replace("[ST," & I.ToString & "]", SnaSta.ToString("0+00." & StrDup(I, "0")))
                                DirFmt = DirFmt.Replace("[OF," & I.ToString & "]", SnaOff.ToString("0." & StrDup(I, "0")))
                            Next
                            Dim MulTxt As MText = LidRef.MText
                            MulTxt.Contents = DirFmt
                            LidRef.MText = MulTxt
                        End If
                    End If

                Case "ST1"

                    ' ST1 lists symbols. XValues(2) = "Y" adds block insert counts from model
                    ' space, XValues(3) = "Y" adds point symbol counts, and an optional XValues(4)
                    ' sets the sample block scale, which is 0.0 when absent.
                    If TypeOf eEntity Is Table Then
                        'Symbol listing
                        Dim TblSym As Table
                        TblSym = eEntity
                        Dim LyrSym As String = DirectCast(XValues(2), TypedValue).Value
                        Dim TypSym As String = DirectCast(XValues(3), TypedValue).Value
                        Dim SymSca As Double = 0.0
                        If XValues.Length > 4 Then
                            SymSca = DirectCast(XValues(4), TypedValue).Value
                        End If
                        Dim ComDic As Dictionary(Of String, String)
                        ComDic = SupExtDatabase.BlockCommentDict(SupExtDatabase.ActDbs())
                        Dim BlkRec As BlockTableRecord
                        BlkRec = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), OpenMode.ForWrite)
                        Dim ListSym As New SortedDictionary(Of String, Integer)
                        If LyrSym = "Y" Then
                            Dim ValGrp As Dictionary(Of String, Integer) = SupExtBlockRec.InsertCounts(BlkRec)
                            ' Counts from both sources are summed by name: a block inserted 4
                            ' times in model space and used 3 times as a point symbol shows 7.
                            For Each cValGrp As KeyValuePair(Of String, Integer) In ValGrp
                                If Not ListSym.ContainsKey(cValGrp.Key) Then
                                    ListSym.Add(cValGrp.Key, cValGrp.Value)
                                Else
                                    ListSym(cValGrp.Key) += cValGrp.Value
                                End If
                            Next
                        End If
                        If TypSym = "Y" Then
                            Dim ValLay As Dictionary(Of String, Integer) = Points.GetSymbols()
                            For Each cValLay As KeyValuePair(Of String, Integer) In ValLay
                                If Not ListSym.ContainsKey(cValLay.Key) Then
                                    ListSym.Add(cValLay.Key, cValLay.Value)
                                Else
                                    ListSym(cValLay.Key) += cValLay.Value
                                End If
                            Next
                        End If
                        ' One data row per name in sorted order. Columns are matched by Name, and
                        ' Description is filled only where the block has a comment.
                        SupExtTable.SetDataRowCount(TblSym, ListSym.Count)

                        Dim G As Integer = SupExtTable.FirstRow(TblSym)
                        For Each ColSym As KeyValuePair(Of String, Integer) In ListSym
                            For C As Integer = 0 To TblSym.Columns.Count - 1
                                Dim DbCol As Column = TblSym.Columns.Item(C)
                                Select Case DbCol.Name
                                    Case "Symbol" : SupExtTable.SetBlock(TblSym, G, C, ColSym.Key, SymSca)
                                    Case "Name" : TblSym.Cells(G, C).Value = ColSym.Key
                                    Case "Count" : TblSym.Cells(G, C).Value = ColSym.Value
                                    Case "Description" : If ComDic.ContainsKey(ColSym.Key) Then TblSym.Cells(G, C).Value = ComDic(ColSym.Key)
                                End Select
                            Next
                            G += 1
                        Next

                    End If

                ' TAO rebuilds the block definition behind a label so its text follows the curve
                ' under the block's insertion point. XValues(2) to XValues(8) fill the
                ' TextParameters fields in order.
                Case "TAO"

                    ' PLANIMETRIC LABELS
                    Dim VrdFlg As Boolean = False
                    Dim VrdTxt As New DrwTxtAlong.TextParameters
                    VrdTxt.DrwStr = DirectCast(XValues(2), TypedValue).Value
                    VrdTxt.LinPos = DirectCast(XValues(3), TypedValue).Value
                    VrdTxt.SpcFac = DirectCast(XValues(4), TypedValue).Value
                    VrdTxt.TxtHgt = DirectCast(XValues(5), TypedValue).Value
                    VrdTxt.TxtSty = SupExtObjectId.ObjMix2Oid(DirectCast(XValues(6), TypedValue).Value.ToString)
                    VrdTxt.TxtRev = DirectCast(XValues(7), TypedValue).Value
                    VrdTxt.VerOfs = DirectCast(XValues(8), TypedValue).Value
                    Dim BloInc As BlockReference = eEntity
                    Dim BlkRec As BlockTableRecord = BloInc.BlockTableRecord.GetObject(OpenMode.ForWrite)
                    Dim OsnPnt As Point3d
                    Dim GetMin As Point3d
                    Dim GetMax As Point3d
                    Dim TaoExt As Extents3d
                    Dim FltLst As List(Of TypedValue)
                    Dim VerFlt As SelectionFilter
                    Dim PmtSel As PromptSelectionResult

                    ' The nearest snap from the insertion point finds the curve. A 0.2 by 0.2
                    ' crossing window around it, filtered by CurveSelect, must then contain
                    ' exactly one curve.
                    OsnPnt = SupExtEditor.GetOsnap(SupExtEditor.ActEdt(), BloInc.Position, "_nea", True)
                    GetMin = New Point3d(OsnPnt.X - 0.1, OsnPnt.Y - 0.1, OsnPnt.Z)
                    GetMax = New Point3d(OsnPnt.X + 0.1, OsnPnt.Y + 0.1, OsnPnt.Z)
                    TaoExt = New Extents3d(GetMin, GetMax)

                    FltLst = New List(Of TypedValue)
                    FltLst.Add(New TypedValue(0, SupExtCurve.CurveSelect))
                    VerFlt = New SelectionFilter(FltLst.ToArray)
                    PmtSel = SupExtEditor.ActEdt.SelectCrossingWindow(TaoExt.MinPoint, TaoExt.MaxPoint, VerFlt)

                    If PmtSel.Value IsNot Nothing AndAlso PmtSel.Value.GetObjectIds.Length = 1 Then

                        SupExtBlockRec.EmptyContents(BlkRec)
                        Dim CrvOid As ObjectId = PmtSel.Value.GetObjectIds(0)
                        Dim CrvEtt As Autodesk.AutoCAD.DatabaseServices.Curve = CrvOid.GetObject(OpenMode.ForRead)
                        Dim DbtLst As List(Of Autodesk.AutoCAD.DatabaseServices.DBText)
                        ' The text along the curve comes back in world coordinates. Shifting each
                        ' piece by the vector from the insertion point to the origin places it in
                        ' definition coordinates relative to the insertion point.
                        DbtLst = DrwTxtAlong.Text(CrvEtt, OsnPnt, VrdTxt)
                        Dim LocPos As Point3d = BloInc.Position
                        Dim MovVec As Vector3d = LocPos.GetVectorTo(New Point3d)
                        Dim olaDbt As DBText
                        For Each olaDbt In DbtLst
                            olaDbt.TransformBy(Matrix3d.Displacement(MovVec))
                            BlkRec.AppendEntity(olaDbt)
                            MyTrans.AddNewlyCreatedDBObject(olaDbt, True)
                        Next
                        SupExtEntity.Update(BloInc)
                        VrdFlg = True

                    End If

                    ' Without exactly one curve, the definition is still rebuilt, as a single
                    ' MText holding the raw string at the definition origin, with the stored
                    ' height and style.
                    If VrdFlg = False Then
                        SupExtBlockRec.EmptyContents(BlkRec)
                        Dim ObjId As ObjectId
                        Dim Mtext As MText
                        ObjId = SupExtBlockRec.AddMtext(BlkRec, New Point3d, 0.0, AttachmentPoint.TopLeft, VrdTxt.DrwStr)
                        Mtext = ObjId.GetObject(OpenMode.ForWrite)
                        Mtext.TextHeight = VrdTxt.TxtHgt
                        Mtext.TextStyleId = VrdTxt.TxtSty
                        SupExtEntity.Update(BloInc)
                    End If
            End Select

            ' Runs after every case, including the ones that changed nothing.
            eEntity.Dispose()
        End If

    End Sub

#End Region '/// OBJECT X COMMANDS


End Class
