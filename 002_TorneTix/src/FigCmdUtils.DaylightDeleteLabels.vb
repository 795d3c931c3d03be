Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports SupportI
Imports SupportII
Imports SupportIII

Partial Module FigCmdUtils
#Region "'DS Command"
    '
    Public Sub Daylight()
        '
        SupExtEditor.DrawClear(SupExtEditor.ActEdt)
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        '
        Dim BegHgt As Double
        Dim BegOff As Double
        Dim Densify As Double
        Dim EndHgt As Double
        Dim EndOff As Double
        Dim Exit_ As Boolean = False
        ' The five settings are read from and saved back to this registry section under MapWorks,
        ' so each value a user changes at a keyword prompt carries over to the next run of the
        ' command.
        Dim RegApplication As String = "FigDrwDay"
        Dim Override As String
        Dim Projections As String
        Dim PtlOid As ObjectId = ObjectId.Null
        Dim SelResult As PromptEntityResult
        '
        BegHgt = CDbl(GenRegistry.RegGetValue("MapWorks", RegApplication, "CutSlp", 25.0#))
        EndHgt = CDbl(GenRegistry.RegGetValue("MapWorks", RegApplication, "FilSlp", 25.0#))
        Densify = CDbl(GenRegistry.RegGetValue("MapWorks", RegApplication, "DenVal", 0.0#))
        ' The stored value must be None, Up or Down. Any other text matches none of the branches
        ' in the bisector loop, so every end keeps its own Z with no slope applied.
        Override = CStr(GenRegistry.RegGetValue("MapWorks", RegApplication, "OvrDir", "None"))
        ' Projection lines are drawn only when this is exactly "Yes". The keyword toggle writes
        ' back either "Yes" or "No".
        Projections = CStr(GenRegistry.RegGetValue("MapWorks", RegApplication, "PrjLin", "Yes"))
        '
        Do Until Exit_ = True
            '
            Dim PEO As PromptEntityOptions
            Dim SelType As List(Of TypedValue)
            '
            SupExtEditor.EchoString(SupExtEditor.ActEdt, _
                String.Format("DS> Cut:{0}, Fill:{1}, Densify:{2}, Override:{3}, Projections:{4}", _
                BegHgt.ToString("0.0000"), EndHgt.ToString("0.0000"), Densify.ToString("0.00"), Override, Projections))
            ' The prompt offers a figure pick and the five setting keywords. Choosing a keyword
            ' changes a setting and loops back to this prompt with the new values echoed.
            PEO = New PromptEntityOptions(vbCrLf & "DS> Open Figure:")
            ' These keyword names must match the Case strings below.
            PEO.Keywords.Add("Cut")
            PEO.Keywords.Add("Fill")
            PEO.Keywords.Add("Densify")
            PEO.Keywords.Add("Override")
            PEO.Keywords.Add("Projections")
            ' Enter at the prompt gives neither OK nor Cancel, so the prompt is shown again. Only
            ' a completed figure pick or Cancel ends the loop.
            PEO.AllowNone = True
            SelType = New List(Of TypedValue)
            SelType.Add(New TypedValue(CInt(DxfCode.Start), "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
            ' AutoCAD requires the reject message to be set before AddAllowedClass. With
            ' exactMatch False, any class derived from Curve is accepted.
            PEO.SetRejectMessage(vbCrLf & "DS> Selected entity is not a figure.")
            PEO.AddAllowedClass(GetType(Curve), False)
            '
            SelResult = SupExtEditor.ActEdt.GetEntity(PEO)
            '
            If SelResult.Status = PromptStatus.OK Then
                '
                Dim CurClone As Curve
                Dim Curve As Curve
                Dim PtlColl As List(Of Point3d)
                ' One transaction covers the surface choice, the build and the optional group. It
                ' is committed at CommitData on every path.
                Dim DAtaTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                '
                Using DAtaTrans
                    ' Model space is opened for write because the edge polyline and the projection
                    ' lines are appended to it.
                    Dim OprSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                    ' A surface is chosen each time a figure is picked. If ValRes is False,
                    ' nothing is built and the command still ends after the commit.
                    Dim SurfaceInf As Surfaces.SurfaceInfo = Surfaces.EditorSelect
                    If SurfaceInf.ValRes = True Then
                        '
                        Curve = CType(SelResult.ObjectId.GetObject(OpenMode.ForWrite), Curve)
                        ' The work is done on a clone that is never added to the drawing, so it is
                        ' disposed by the Using block.
                        CurClone = CType(Curve.Clone, Curve)
                        Using CurClone
                            '
                            If CurClone.Closed = False Then
                                '
                                Dim CurveVtcs As List(Of Point3d)
                                Dim Point As PromptPointResult
                                Dim PtlVtcs As List(Of Point3d)
                                '
                                PtlVtcs = New List(Of Point3d)
                                ' The figure's own vertices are kept apart from the working list.
                                ' The projection test in the edging loop compares bisector begin
                                ' points against this list, so densified points get no projection
                                ' line.
                                CurveVtcs = SupExtCurve.Points(CurClone)
                                ' A densify value of zero means only the figure's own vertices are
                                ' used.
                                If Densify = 0 Then
                                    PtlVtcs.AddRange(CurveVtcs.ToArray)
                                Else
                                    ' A nonzero value replaces the empty list with the points
                                    ' returned by Densified for the stored target.
                                    PtlVtcs = SupExtCurve.Densified(CurClone, Densify)
                                End If
                                '
                                Point = SupExtEditor.ActEdt.GetPoint(New PromptPointOptions(vbCrLf & "DS> Pick Side:"))
                                ' Cancelling the side pick skips building but still reaches the
                                ' commit, so the transaction is closed normally with nothing
                                ' added.
                                If Point.Status <> PromptStatus.OK Then GoTo CommitData
                                '
                                Dim OfsDate = Now
                                ' PointDistOffset fills BegOff and EndOff by reference from the
                                ' picked side point. Only EndOff is used afterwards, for its sign.
                                SupExtCurve.PointDistOffset(CurClone, Point.Value, BegOff, EndOff)
                                ' The sign of EndOff decides the side; a negative offset is
                                ' reported as Left and is also passed below as the bisector side.
                                Dim Orientation As String = CStr(IIf(EndOff < 0.0#, "Left", "Right"))
                                '
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" & Orientation & "] Building ... ", False)
                                '
                                Dim PtlOff As Double = SupExtMath.Distance(PtlVtcs.Item(0), Point.Value, False)
                                '
                                Dim OprOlds As New List(Of ObjectId)
                                Dim PtlBirs As List(Of Segment)
                                ' The side flag is True only for a positive EndOff. The returned
                                ' segments are worked one by one below and end up as the edge
                                ' points.
                                PtlBirs = SupExtPoint3d.Bisectors(PtlVtcs, PtlOff, EndOff > 0.0#)
                                '
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" & Orientation & "] Building, Projecting ... ", False)
                                '
                                Dim OprNews As New List(Of Segment)
                                '
                                For Each PtlBir As Segment In PtlBirs
                                    '
                                    Dim BegPnt As Point3d
                                    Dim BegZed As Double
                                    Dim EndPnt As Point3d
                                    Dim EndZed As Double
                                    Dim ProPnt As Point3d
                                    Dim SetZed As Double
                                    '
                                    BegPnt = PtlBir.BegPnt
                                    EndPnt = PtlBir.EndPnt
                                    ' The end elevation starts from the bisector end's own Z. Each
                                    ' override branch below only adds to it or subtracts from it.
                                    EndZed = EndPnt.Z
                                    '
                                    If Override = "None" Then
                                        ' Cut or fill is chosen per bisector: if the surface at
                                        ' its start is above the start, the end is raised by the
                                        ' cut slope, otherwise lowered by the fill slope. Slopes
                                        ' are percentages over the run PtlOff, e.g. PtlOff 10 and
                                        ' 25 gives a 2.5 rise or drop.
                                        SetZed = Surfaces.ElevAtPoint(PtlBir.BegPnt, SurfaceInf.SurNam)
                                        ' Only surface elevations above -32767 are used; otherwise
                                        ' the end keeps its own Z and no slope is applied.
                                        If SetZed > -32767.0# Then
                                            ' The comparison is made against the bisector's begin
                                            ' Z, so the result depends on whether the surface lies
                                            ' above or below the figure at that point.
                                            BegZed = PtlBir.BegPnt.Z
                                            If SetZed > BegZed Then
                                                EndZed += (PtlOff * (BegHgt / 100.0#))
                                            Else
                                                EndZed -= (PtlOff * (EndHgt / 100.0#))
                                            End If
                                        End If
                                    ElseIf Override = "Up" Then
                                        ' Up always applies the cut slope and ignores the surface.
                                        ' For example, a PtlOff of 10 and a BegHgt of 25 raise the
                                        ' end by 2.5.
                                        EndZed += (PtlOff * (BegHgt / 100.0#))
                                    ElseIf Override = "Down" Then
                                        ' Down always applies the fill slope the same way. For
                                        ' example, a PtlOff of 10 and an EndHgt of 40 lower the
                                        ' end by 4.
                                        EndZed -= (PtlOff * (EndHgt / 100.0#))
                                    End If
                                    '
                                    SupExtPoint3d.SetElevAbsolute(EndPnt, EndZed)
                                    ' The sloped line from BegPnt to EndPnt is intersected with
                                    ' the chosen surface. The default Point3d is taken as no hit.
                                    ProPnt = Surfaces.Intersection(SurfaceInf.SurNam, BegPnt, EndPnt)
                                    '
                                    If ProPnt.Equals(New Point3d) = False Then
                                        ' On a hit, the bisector is shortened or extended to the
                                        ' daylight point. Without a hit it keeps its sloped end.
                                        PtlBir.EndPnt = ProPnt
                                    End If
                                    ' Every bisector is kept, hit or not, so the edge has one
                                    ' point per bisector.
                                    OprNews.Add(PtlBir)
                                    '
                                Next
                                '
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" & Orientation & "] Building, Projecting, Edging ... ", False)
                                '
                                PtlColl = New List(Of Point3d)
                                '
                                For Each PtlBld As Segment In OprNews
                                    '
                                    Dim NewOid As ObjectId
                                    '
                                    If Projections = "Yes" And CurveVtcs.Contains(PtlBld.BegPnt) = True Then
                                        ' Each projection line runs from a figure vertex to its
                                        ' daylight point. Its id is collected so all the lines can
                                        ' be grouped afterwards.
                                        NewOid = SupExtBlockRec.AddLine(OprSpc, PtlBld.BegPnt, PtlBld.EndPnt)
                                        OprOlds.Add(NewOid)
                                    End If
                                    '
                                    PtlColl.Add(PtlBld.EndPnt)
                                    '
                                Next
                                '
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" & Orientation & "] Building, Projecting, Edging, Drawing ... ", False)
                                '
                                SupExtPoint3d.SortByDist(PtlColl, PtlColl.Item(0))
                                '
                                Using OprNew As Polyline3d = New Polyline3d(Poly3dType.SimplePoly, _
                                    SupExtPntCollection.ToCollection(PtlColl), False)
                                    '
                                    OprNew.SetDatabaseDefaults()
                                    ' The edge line takes its layer, color and other common
                                    ' properties from the picked figure.
                                    OprNew.SetPropertiesFrom(CurClone)
                                    ' The polyline is appended to model space and then registered
                                    ' with the transaction, in that order, so it becomes part of
                                    ' the drawing when the transaction commits.
                                    OprSpc.AppendEntity(OprNew)
                                    '
                                    DAtaTrans.AddNewlyCreatedDBObject(OprNew, True)
                                    '
                                    PtlOid = OprNew.ObjectId
                                    '
                                End Using
                                '
                                If Projections = "Yes" AndAlso OprOlds.Count > 0 Then
                                    Dim AddGrpKey As String
                                    Dim DcyDctDrw As DBDictionary
                                    Dim NewGroup As Group
                                    ' The group is keyed by a date-time key, and it must be in the
                                    ' dictionary and the transaction before entities can be
                                    ' appended.
                                    AddGrpKey = GenDateTime.DateTimeKey()
                                    DcyDctDrw = CType(SupExtDatabase.ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite), DBDictionary)
                                    ' The True argument makes the group selectable, so picking one
                                    ' projection line selects them all.
                                    NewGroup = New Group("Added: " & Format(Now, ""), True)
                                    DcyDctDrw.SetAt(AddGrpKey, NewGroup)
                                    DAtaTrans.AddNewlyCreatedDBObject(NewGroup, True)
                                    ' The collected projection line ids are converted to an
                                    ' ObjectIdCollection and appended together.
                                    NewGroup.Append(SupExtObjectId.ToCollection(OprOlds))
                                End If
                                '
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" & Orientation & "] Building, Projecting, Edging, Drawing ... " & _
                                    Now.Subtract(OfsDate).TotalSeconds.ToString("0.0000 Seconds"), True)
                                ' Lets the final timing message show before control returns.
                                GenSystem.DoEvents()
                                '
                            Else
                                ' A closed figure is reported and nothing is built. The loop still
                                ' ends, because Exit_ is set after the commit.
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Selected Figure Closed !!!")
                            End If
                        End Using
                    Else
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Selecting Surface !!!")
                    End If
' The jump from a cancelled side pick leaves the inner Using block, so the clone is still disposed
' before the commit runs.
CommitData:
                    ' Commit runs on every path, including a closed figure or a failed surface
                    ' pick, in which case nothing has been added.
                    DAtaTrans.Commit()
                End Using
                '
                Exit_ = True
                '
            ElseIf SelResult.Status = PromptStatus.Keyword Then
                '
                Select Case SelResult.StringResult
                    '
                    Case "Cut"
                        ' The slope is only saved when the prompt returns True. BegHgt is passed
                        ' in so that prompt can update it.
                        If ComSupport.GetSlope(SupExtEditor.ActEdt, "Cut Value", BegHgt) Then
                            ' GetSlope receives BegHgt by reference. The registry is written only
                            ' when it returns True, so a cancelled slope prompt leaves the saved
                            ' value unchanged.
                            GenRegistry.RegPutValue("MapWorks", RegApplication, "CutSlp", BegHgt)
                        End If
                        '
                    Case "Fill"
                        If ComSupport.GetSlope(SupExtEditor.ActEdt, "Fill Value", EndHgt) Then
                            GenRegistry.RegPutValue("MapWorks", RegApplication, "FilSlp", EndHgt)
                        End If
                        '
                    Case "Densify"
                        Dim DenGet As PromptDoubleResult
                        Dim DenOpt As New PromptDoubleOptions(vbCrLf & "DS> Densify Target:")
                        ' Zero is allowed because it turns densifying off.
                        DenOpt.AllowZero = True
                        ' Enter returns a None status rather than OK, which leaves Densify and the
                        ' registry untouched.
                        DenOpt.AllowNone = True
                        ' The current target is offered as the default, so accepting it rewrites
                        ' the same value.
                        DenOpt.DefaultValue = Densify
                        DenGet = SupExtEditor.ActEdt.GetDouble(DenOpt)
                        If DenGet.Status = PromptStatus.OK Then
                            Densify = DenGet.Value
                            GenRegistry.RegPutValue("MapWorks", RegApplication, "DenVal", Densify)
                        End If
                        '
                    Case "Override"
                        Dim PKO As New PromptKeywordOptions(vbCrLf & "DS> Override:")
                        Dim PKR As PromptResult
                        PKO.Keywords.Add("Up")
                        PKO.Keywords.Add("Down")
                        PKO.Keywords.Add("None")
                        ' The current setting is the default, so the stored value must be one of
                        ' Up, Down or None.
                        PKO.Keywords.Default = Override
                        PKO.AllowNone = True
                        PKR = SupExtEditor.ActEdt.GetKeywords(PKO)
                        ' Both statuses are accepted, so either way of ending the keyword prompt
                        ' stores its StringResult as the new override.
                        If PKR.Status = PromptStatus.OK Or PKR.Status = PromptStatus.Keyword Then
                            Override = PKR.StringResult
                            GenRegistry.RegPutValue("MapWorks", RegApplication, "OvrDir", Override)
                        End If
                        '
                    Case "Projections"
                        ' This toggles with no prompt, and each choice is saved at once.
                        Projections = CStr(IIf(Projections = "Yes", "No", "Yes"))
                        GenRegistry.RegPutValue("MapWorks", RegApplication, "PrjLin", Projections)
                        '
                End Select
                '
            ElseIf SelResult.Status = PromptStatus.Cancel Then
                ' Cancel leaves the loop without building anything. Statuses other than OK,
                ' Keyword and Cancel fall through and show the prompt again.
                Exit_ = True
            End If
            '
        Loop
        '
    End Sub
    '
    Public Sub DeleteLabels()
        '
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        '
        Dim PtlColl As List(Of Point3d)
        '
        Dim FigSelTyp As New List(Of TypedValue)
        ' The filter limits the selection to figure types by their DXF start names, the same list
        ' the Daylight prompt names.
        FigSelTyp.Add(New TypedValue(CInt(DxfCode.Start), "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        '
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim FigSelFlt As New Autodesk.AutoCAD.EditorInput.SelectionFilter(FigSelTyp.ToArray)
        Dim FigSelEnt As Autodesk.AutoCAD.EditorInput.PromptSelectionResult
        ' Nothing happens unless the selection ends with OK. An empty or cancelled selection
        ' leaves the command silently.
        FigSelEnt = SupExtEditor.ActEdt.GetSelection(FigSelFlt)
        '
        If FigSelEnt.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            '
            Dim ExtAppTyp As New List(Of TypedValue)
            ' Labels are found through extended data under the DSMW_UPDATE application, across the
            ' whole drawing rather than the selection.
            ExtAppTyp.Add(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "DSMW_UPDATE"))
            '
            Dim GenSegFlt As New Autodesk.AutoCAD.EditorInput.SelectionFilter(ExtAppTyp.ToArray)
            Dim GenSegEnt As Autodesk.AutoCAD.EditorInput.PromptSelectionResult
            ' SelectAll returns a Value of Nothing when no entity in the drawing carries
            ' DSMW_UPDATE data. That case goes to the message at the end.
            GenSegEnt = SupExtEditor.ActEdt.SelectAll(New Autodesk.AutoCAD.EditorInput.SelectionFilter(ExtAppTyp.ToArray))
            '
            If Not (GenSegEnt.Value Is Nothing) Then
                '
                Dim FigColl As New List(Of ObjectId)
                ' UpdColl holds the selected figures. FigColl, despite its name, gathers the ids
                ' of the labels to erase. PtlPnts holds every figure vertex once.
                Dim UpdColl As New List(Of ObjectId)
                Dim PtlPnts As New List(Of Point3d)
                ' One transaction covers the whole scan and the erase. A label is erased only if
                ' it is matched to a selected figure.
                Dim DAtaTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                '
                Using DAtaTrans
                    '
                    Dim OprOid As ObjectId
                    Dim OprEnt As Entity
                    '
                    For Each OprOid In FigSelEnt.Value.GetObjectIds
                        '
                        OprEnt = CType(OprOid.GetObject(OpenMode.ForRead), Entity)
                        '
                        PtlColl = SupExtTransform.GetPoints(OprEnt.ObjectId)
                        For Each ActPnt As Point3d In PtlColl
                            SupExtPoint3d.CheckAdd(PtlPnts, ActPnt)
                        Next
                        '
                        UpdColl.Add(OprOid)
                        '
                    Next
                    '
                    Dim GenOid As ObjectId
                    Dim GenEnt As Entity
                    '
                    For Each GenOid In GenSegEnt.Value.GetObjectIds
                        '
                        Dim PurLbl As Boolean = False
                        ' Each candidate is opened for write. The erasing itself is done after the
                        ' loop, by ObjectErase on the gathered ids.
                        GenEnt = CType(GenOid.GetObject(OpenMode.ForWrite), Entity)
                        '
                        If Not (GenEnt.XData Is Nothing) Then
                            ' A label is marked for deletion if any handle in its DSMW_UPDATE data
                            ' resolves to one of the selected figures.
                            For Each XdtVal As TypedValue In GenEnt.GetXDataForApplication("DSMW_UPDATE").AsArray
                                If XdtVal.TypeCode = CInt(DxfCode.ExtendedDataHandle) Then
                                    Dim TmpOid As ObjectId
                                    ' The handle value is turned into an ObjectId so it can be
                                    ' compared with the selected figure ids.
                                    TmpOid = SupExtObjectId.ObjMix2Oid(XdtVal.Value)
                                    If UpdColl.Contains(TmpOid) Then
                                        ' CheckAdd keeps a label from being listed twice when
                                        ' several of its handles match.
                                        SupExtObjectId.CheckAdd(FigColl, GenOid)
                                        PurLbl = True
                                    End If
                                End If
                            Next
                            ' Labels with no handle match are checked in two more ways. MText
                            ' matches if a field string contains a selected figure's id. A block
                            ' reference matches if its insertion point equals a gathered vertex
                            ' exactly.
                            If PurLbl = False Then
                                If TypeOf GenEnt Is MText Then
                                    Dim GenMtx As MText = CType(GenEnt, MText)
                                    Dim StrColl As List(Of String) = SupExtText.FieldStrings(GenMtx)
                                    For Each Tmp As String In StrColl
                                        For Each UpdOid As ObjectId In UpdColl
                                            ' Exit For leaves only the inner loop over figures.
                                            ' Later field strings are still checked, and CheckAdd
                                            ' prevents a second entry.
                                            If Tmp.Contains(SupExtObjectId.AsString(UpdOid)) Then
                                                SupExtObjectId.CheckAdd(FigColl, GenMtx.ObjectId)
                                                Exit For
                                            End If
                                        Next
                                    Next
                                ElseIf TypeOf GenEnt Is BlockReference Then
                                    Dim GenBrf As BlockReference = CType(GenEnt, BlockReference)
                                    If PtlPnts.Contains(GenBrf.Position) Then
                                        SupExtObjectId.CheckAdd(FigColl, GenOid)
                                    End If
                                End If
                            End If
                        End If
                        '
                    Next
                    '
                    SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, FigColl)
                    DAtaTrans.Commit()
                    '
                End Using
                '
            Else
                '
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No General Segment Labels Found !!!")
                '
            End If
            '
        End If
        '
    End Sub
#End Region
End Module
