' Two drawing commands share this module. Connect chains selected survey points into 3D polylines,
' one per description pattern. For each pattern it starts from a picked location and keeps hopping
' to the nearest matching point it has not yet used. Convert rebuilds selected arcs, lines,
' multilines, polylines and splines as a chosen entity type using vertex lists from GenFigures. It
' copies entity data to each replacement and erases the sources only when DELOBJ is above zero.
' The last type chosen is kept in the registry and offered as the default on the next run.
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Partial Module FigCmdUtils
    Public Sub Connect()
        Call SetCommandHelp(ActEdt, "")
        ' Nothing happens without at least one selected point, so later steps can assume APts is
        ' non-empty.
        Dim APts As List(Of SurveyPoint) = Points.SelectPoints("")
        If APts.Count > 0 Then
            Dim StaPtO As PromptPointOptions = New PromptPointOptions(ControlChars.CrLf & "DS> Pick Near Starting Point: ")
            Dim StaPtR As PromptPointResult = ActEdt.GetPoint(StaPtO)
            If StaPtR.Status <> PromptStatus.OK Then Exit Sub
            'Get description match
            Dim ADsc As List(Of String) = New List(Of String)
            Dim DscO As PromptStringOptions = New PromptStringOptions(ControlChars.CrLf & "DS> Description Match(s):")
            Dim DscR As PromptResult = ActEdt.GetString(DscO)
            If DscR.Status = PromptStatus.OK Then
                ' Several patterns can be typed separated by commas, and each one yields its own
                ' polyline. An empty reply gives a single empty pattern, and "**" then matches
                ' every description.
                ADsc.AddRange(DscR.StringResult.Split(","c))
            Else
                ' If the prompt is cancelled, the pattern "?" is used instead. With Like, "*?*"
                ' matches any description that has at least one character.
                ADsc.Add("?")
            End If
            'Loop thru
            Dim Ids As List(Of ObjectId) = New List(Of ObjectId)
            Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim BlkTblRcd As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                ' Fnds is rebuilt for every pattern. A point matching two patterns can therefore
                ' appear in both polylines, but never twice in one.
                For Each Dsc As String In ADsc
                    Dim APt As List(Of Point3d) = New List(Of Point3d)
                    Dim StrtPt As Point3d = StaPtR.Value
                    Dim LpDne As Boolean = False
                    Dim Fnds As List(Of Integer) = New List(Of Integer)
                    ' This is a greedy nearest-neighbour walk. Each pass scans all unused matching
                    ' points, takes the one closest to StrtPt, and makes it the new StrtPt. For
                    ' example, from a pick at x=0 with matches at x=1, 5 and 2, the order is 1, 2,
                    ' 5. The loop ends when no unused match is left.
                    Do Until LpDne
                        Dim FndIdx As Integer = -1
                        Dim FndPt As Point3d
                        Dim FndDst As Double = Double.MaxValue
                        For I As Integer = 0 To APts.Count - 1
                            If Not Fnds.Contains(I) Then
                                Dim Pt As SurveyPoint = APts(I)
                                If Pt.FullDescription Like "*" & Dsc & "*" Then
                                    Dim Dst As Double = SupExtPoint3d.DistanceTo(StrtPt, Pt.Location, False)
                                    ' The test is strict, so on equal distances the point with the
                                    ' lower index wins.
                                    If Dst < FndDst Then
                                        FndPt = Pt.Location
                                        FndIdx = I
                                        FndDst = Dst
                                    End If
                                End If
                            End If
                        Next
                        If FndIdx > -1 Then
                            Fnds.Add(FndIdx)
                            APt.Add(FndPt)
                            StrtPt = FndPt
                        Else
                            LpDne = True
                        End If
                    Loop
                    ' At least two points are needed to form a segment, so a pattern with zero or
                    ' one match adds nothing.
                    If APt.Count > 1 Then
                        Using P3d As Polyline3d = New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(APt), False)
                            P3d.SetDatabaseDefaults()
                            BlkTblRcd.AppendEntity(P3d)
                            Tx.AddNewlyCreatedDBObject(P3d, True)
                            Ids.Add(P3d.ObjectId)
                        End Using
                    End If
                Next
                Tx.Commit()
            End Using
        End If
    End Sub
    Public Sub Convert()
        Call SetCommandHelp(ActEdt, "")
        Dim CmdNm As String = "FigCnvTyp"
        ActEdt.WriteMessage(ControlChars.Lf & "DS> Select Figures ...")
        Dim Fltr As SelectionFilter = Nothing
        Dim FltrLst As List(Of TypedValue) = New List(Of TypedValue)
        With FltrLst 'reduce selection listing
            ' Restricting the selection by DXF type name keeps objects GenFigures is not asked to
            ' read out of the loop below.
            Dim tv As TypedValue = New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE")
            .Add(tv)
            Fltr = New SelectionFilter(FltrLst.ToArray)
        End With
        Dim RtnSel As PromptSelectionResult = ActEdt.GetSelection(Fltr)
        If RtnSel.Status <> PromptStatus.OK Then Exit Sub
        Dim AStr As List(Of String) = New List(Of String)
        Dim AOpt As List(Of String) = New List(Of String)
        Dim OIds As ObjectIdCollection = New ObjectIdCollection(RtnSel.Value.GetObjectIds)
        Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim OId As ObjectId = New ObjectId
            Dim OEnt As Entity
            For Each OId In OIds
                OEnt = Tx.GetObject(OId, OpenMode.ForRead)
                ' The short .NET type names are gathered into AStr, only to be echoed so the user
                ' can see what was picked.
                GenStrings.CheckAdd(AStr, GenStrings.SplitLast(OEnt.GetType.ToString, ""))
            Next
            Tx.Commit()
        End Using
        Call EchoString(ActEdt, "DS> Selected Types: " & GenStrings.Joined(AStr, ","), True)
        'display options
        Dim PC As PromptKeywordOptions = New PromptKeywordOptions(ControlChars.CrLf & "DS> Convert to ")
        PC.Keywords.Add("2dPoly")
        PC.Keywords.Add("3dPoly")
        PC.Keywords.Add("Mline")
        PC.Keywords.Add("Spline")
        ' The default keyword is the option stored by the previous run under "CnvOpt", falling
        ' back to 2dPoly.
        PC.Keywords.Default = CStr(GenRegistry.RegGetValue("MapWorks", CmdNm, "CnvOpt", "2dPoly"))
        Dim RTN As PromptResult = ActEdt.GetKeywords(PC)
        If RTN.Status = PromptStatus.OK Or RTN.Status = PromptStatus.Keyword Then
            Dim EraIds As List(Of ObjectId) = New List(Of ObjectId)
            Dim PLId As ObjectId
            ' VO is handed to ExtCircularArc.Points when arcs are turned into intermediate
            ' vertices.
            Dim VO As Double = MapDefault.GenMidOrd
            ' The choice is saved before conversion, so it becomes the next default even if
            ' nothing is converted.
            GenRegistry.RegPutValue("MapWorks", CmdNm, "CnvOpt", RTN.StringResult)
            Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim BlkTblRcd As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                For Each OId As ObjectId In OIds
                    Dim CIsClsd As Boolean
                    Dim Ent As Entity
                    Dim LCol As List(Of Vertex3d)
                    PLId = ObjectId.Null
                    Ent = Tx.GetObject(OId, OpenMode.ForWrite)
                    LCol = GenFigures.GetData(Ent)
                    ' For arcs, the list from GetData is replaced. The arc is rebuilt as a
                    ' three-point CircularArc3d, and its start point, the generated points and its
                    ' end point become the vertices.
                    If OId.ObjectClass.Name = "AcDbArc" Then
                        Dim Arc As Arc = Ent
                        Using CA3d As CircularArc3d = New CircularArc3d(Arc.StartPoint, SupExtArc.MidPoint(Arc), Arc.EndPoint)
                            LCol = New List(Of Vertex3d)
                            LCol.Add(New Vertex3d(CA3d.StartPoint))
                            For Each Pt As Point3d In ExtCircularArc.Points(CA3d, VO)
                                LCol.Add(New Vertex3d(Pt))
                            Next
                            LCol.Add(New Vertex3d(CA3d.EndPoint))
                        End Using
                    End If
                    CIsClsd = SupExtEntity.IsClosed(Ent)
                    ' Each case skips objects that are already the target class. Those keep PLId
                    ' as Null and are not added to EraIds, so they survive.
                    Select Case RTN.StringResult.ToUpper
                        Case "2DPOLY"
                            If OId.ObjectClass.Name <> "AcDbPolyline" Then
                                Using P2d As Polyline = New Polyline(LCol.Count)
                                    P2d.SetPropertiesFrom(Ent)
                                    For I As Integer = 0 To LCol.Count - 1
                                        ' Bulges are carried over, so arc segments stay curved in
                                        ' the 2D polyline. Widths are set to 0.
                                        P2d.AddVertexAt(I, SupExtPoint3d.To2D(LCol(I).Point), LCol(I).Bulge, 0, 0)
                                    Next
                                    P2d.Closed = CIsClsd
                                    ' Plinegen makes the linetype pattern run continuously across
                                    ' vertices instead of restarting at each one.
                                    P2d.Plinegen = True
                                    BlkTblRcd.AppendEntity(P2d)
                                    Tx.AddNewlyCreatedDBObject(P2d, True)
                                    PLId = P2d.ObjectId
                                End Using
                                EraIds.Add(OId)
                            End If
                        Case "3DPOLY"
                            If OId.ObjectClass.Name <> "AcDb3dPolyline" Then
                                ' A simple 3D polyline has no bulges, so curved segments become
                                ' straight chords. SetData then stores the full vertex list on the
                                ' new entity.
                                Using P3d As Polyline3d = New Polyline3d(Poly3dType.SimplePoly, Vertex3dList.ToCollection(LCol), CIsClsd)
                                    P3d.SetPropertiesFrom(Ent)
                                    BlkTblRcd.AppendEntity(P3d)
                                    Tx.AddNewlyCreatedDBObject(P3d, True)
                                    GenFigures.SetData(P3d, LCol)
                                    PLId = P3d.ObjectId
                                End Using
                                EraIds.Add(OId)
                            End If
                        Case "MLINE"
                            If OId.ObjectClass.Name <> "AcDbMline" Then
                                Using MLn As Mline = New Mline
                                    MLn.SetPropertiesFrom(Ent)
                                    ' The multiline takes the drawing's current multiline style
                                    ' and the CMLSCALE scale. Only vertex points are appended, so
                                    ' bulges are dropped.
                                    MLn.Style = ActDbs.CmlstyleID
                                    MLn.Scale = CDbl(Application.GetSystemVariable("CMLSCALE"))
                                    MLn.Normal = Vector3d.ZAxis
                                    For I As Integer = 0 To LCol.Count - 1
                                        MLn.AppendSegment(LCol(I).Point)
                                    Next
                                    MLn.IsClosed = CIsClsd
                                    BlkTblRcd.AppendEntity(MLn)
                                    Tx.AddNewlyCreatedDBObject(MLn, True)
                                    PLId = MLn.ObjectId
                                End Using
                                EraIds.Add(OId)
                            End If
                        Case "SPLINE"
                            If OId.ObjectClass.Name <> "AcDbSpline" Then
                                ' The vertices are used as fit points with order 4 (cubic) and a
                                ' fit tolerance of 0, so the curve passes through every vertex.
                                Using Spln As Spline = New Spline(Vertex3dList.ToCollection(LCol), 4, 0)
                                    Spln.SetPropertiesFrom(Ent)
                                    BlkTblRcd.AppendEntity(Spln)
                                    Tx.AddNewlyCreatedDBObject(Spln, True)
                                    PLId = Spln.ObjectId
                                End Using
                                EraIds.Add(OId)
                            End If
                    End Select
                    EntityData.CopyData(OId, PLId)
                Next
                ' Erasing happens inside the same transaction before Commit. If the commit does
                ' not happen, the originals stay along with the new entities.
                If Application.GetSystemVariable("DELOBJ") > 0 Then ObjectErase(ActDbs, EraIds)
                Tx.Commit()
            End Using
        End If
    End Sub

End Module
