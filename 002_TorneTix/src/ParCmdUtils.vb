' Provides four interactive drawing-editor commands for parcel work: breaking up selected
' linework, turning closed polylines and hatch boundaries into named parcels, entering a traverse
' from deed calls while recording it as a script, and drawing a setback outline inside a chosen
' parcel. Each routine clears the command help and gathers input through the active editor's
' prompts. Database writes happen inside short transactions that are committed, or else disposed
' in Finally or Using blocks. Timing and progress are echoed to the command line, with DoEvents
' calls between steps so the screen can refresh. The routines share no module state. Deed entry
' keeps its points, entity ids and script lines in local lists that must stay in step, and setback
' distances persist between runs in the registry.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports System.Windows.Forms

Module ParCmdUtils

    ''' <summary>
    ''' Asks for lines, arcs and lightweight polylines and hands their ids to
    ''' SupExtEntity.BreakupAll with False as its second argument. It reports how many objects come
    ''' back and the elapsed time, then makes those returned objects the current selection.
    ''' </summary>
    Public Sub BreakAll()

        Call SetCommandHelp(ActEdt, "")

        'PreProcessing ...
        Dim fltArr As New List(Of TypedValue)
        ' DxfCode.Start filters on the entity type name, and the comma list lets any of the three
        ' types pass, so other picked objects are left out of the selection.
        fltArr.Add(New TypedValue(DxfCode.Start, "LINE,ARC,LWPOLYLINE"))
        Dim selFilter As New SelectionFilter(fltArr.ToArray)

        Dim selResult As PromptSelectionResult = ActEdt.GetSelection(selFilter)
        ' Escape or a failed pick ends the command before any work or timing starts.
        If selResult.Status <> PromptStatus.OK Then Exit Sub
        ' Timing starts after the prompt, so the time the user spends picking is not counted in
        ' the reported seconds.
        Dim dtcSta As DateTime = Now

        Dim selIds As New List(Of ObjectId)(selResult.Value.GetObjectIds)

        '== Request To Process Objects!
        Dim objIds As List(Of ObjectId) = SupExtEntity.BreakupAll(selIds, False)

        ' Elapsed time is TotalSeconds formatted to four decimals; for example, 1.23456 seconds is
        ' shown as 1.2346 Seconds.
        Call EchoString(ActEdt, "DS> Total of (" & objIds.Count & ") Objects Remain ... " & _
                        Now.Subtract(dtcSta).TotalSeconds.ToString("0.0000 Seconds"), True)

        ' Allow other processes to have some time
        GenSystem.DoEvents()

        ' Selecting the result leaves the broken-up objects ready for the next command.
        Call SetSelection(ActEdt, objIds)

    End Sub

    'Conversion Process, Proven To Work!
    Public Sub Convert()

        ' Works in two passes. A first transaction turns each selected hatch into boundary objects
        ' and keeps a lone boundary as an extra input. A second transaction then turns every
        ' lightweight polyline in the enlarged selection into a parcel named from the text label
        ' lying inside it. Polylines that cannot become parcels are coloured, highlighted, moved
        ' to the top of the draw order and listed by id at the end.
        Call SetCommandHelp(ActEdt, "")

        Call ActEdt.WriteMessage(Chr(10) & "DS> Select Hatches, Polylines, and Mtext/Text ...")

        'PreProcessing ...
        Dim fltArr As New List(Of TypedValue)
        ' Text and MText pass the filter so their label points can be read, and hatches feed the
        ' boundary pass; only LWPOLYLINE ids ever become parcels.
        fltArr.Add(New TypedValue(DxfCode.Start, "HATCH,MTEXT,LWPOLYLINE,TEXT"))
        Dim selFilter As New SelectionFilter(fltArr.ToArray)

        Dim selResult As PromptSelectionResult = ActEdt.GetSelection(selFilter)
        If selResult.Status <> PromptStatus.OK Then Exit Sub

        Dim dtcSta As DateTime = Now

        ' newLis collects boundary polylines made from hatches, and rmvLis collects polylines
        ' whose parcel creation failed, for the report at the end.
        Dim newLis As New List(Of ObjectId)
        Dim rmvLis As New List(Of ObjectId)
        Dim selIds As New List(Of ObjectId)(selResult.Value.GetObjectIds)
        ' The active document's database serves both transactions and the erasing of unwanted
        ' hatch boundaries.
        Dim actDbs As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

        Call EchoString(ActEdt, "DS> PreProcessing Selected Objects ... ", False)
        GenSystem.DoEvents()

        ' Each selected object is opened read-only; objects that are not hatches are skipped in
        ' this pass and only matter in the conversion loop.
        Dim traMgr As Transaction = actDbs.TransactionManager.StartTransaction()
        Try
            For Each objId As ObjectId In selIds
                Dim objEnt As Object = traMgr.GetObject(objId, OpenMode.ForRead)
                If TypeOf objEnt Is Hatch Then
                    Dim objHat As Hatch = CType(objEnt, Hatch)
                    'Break selected hatch into simple loops!
                    Dim objLis As List(Of ObjectId) = SupExtHatch.CreateBoundaries(objHat)
                    ' Any count other than one, including zero, sends the whole list to
                    ' ObjectErase, so such a hatch adds no parcel polyline.
                    If objLis.Count = 1 Then
                        'An invalid boundary is possible!
                        newLis.Add(objLis(0))
                    Else
                        'Deletes are only needed for multiple boundaries!
                        Call SupExtDatabase.ObjectErase(actDbs, objLis)
                    End If
                End If
            Next
            ' Committing here keeps the new boundary objects and the erasures before the second
            ' pass reads them.
            traMgr.Commit()
        Finally
            If Not traMgr Is Nothing Then
                traMgr.Dispose()
            End If
        End Try

        'Add new simple loop objects to selected set!
        For Each objId As ObjectId In newLis
            ' Appending after the transaction loop is needed because adding to selIds while it is
            ' being enumerated by For Each would throw.
            selIds.Add(objId)
        Next

        Call EchoString(ActEdt, "DS> PreProcessing Selected Objects ... " & _
                               Now.Subtract(dtcSta).TotalSeconds.ToString("0.0000 Seconds"), True)

        GenSystem.DoEvents()

        Dim traAll As Transaction = actDbs.TransactionManager.StartTransaction()
        Try
            '== Main BlockTable and BlockTableRecord
            Dim modSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

            ' plnLis starts from the existing parcel names and grows as parcels are added, so it
            ' serves as the duplicate-name check for the whole run.
            Dim plnLis As List(Of String) = Parcels.List

            ' Label points are gathered once from the selection; each one found inside a polyline
            ' is removed, so it names at most one parcel.
            Dim labLst As List(Of SupExtEditor.PntLabType) = SupExtEditor.VisibleLabels(selIds)

            Call SetStatus(ActEdt, "0% Complete")
            GenSystem.DoEvents()

            dtcSta = Now

            Call EchoString(ActEdt, "DS> Converting Polyline Objects ... ", False)
            GenSystem.DoEvents()

            Dim intCur As Integer              '= Loop index.
            Dim tmePer As Integer              '= Current TimePercent processed.
            Dim tmePas As Integer              '= Previous TimePercent updated.
            ' totCnt also includes text, hatch and boundary ids, so progress counts every id, not
            ' just polylines.
            Dim totCnt As Integer = selIds.Count

            For Each objId As ObjectId In selIds

                ' ObjectClass.DxfName is read from the id without opening the object, so ids that
                ' are not polylines cost only this check and a progress step.
                If objId.ObjectClass.DxfName = "LWPOLYLINE" Then

                    ' GetObject on the id uses the top transaction, traAll, so the polyline stays
                    ' open until that transaction ends.
                    Dim objPLn As Polyline = objId.GetObject(OpenMode.ForRead)

                    ' nodArr is the polyline's vertex list, used together with its extents for the
                    ' point-in-polygon test.
                    Dim nodArr As List(Of Point3d) = SupExtEntity.Points(objPLn, 0)

                    '== First Find Containing Area's Label Point If Available!
                    Dim labStr As String = objId.ToString.Replace("(", "").Replace(")", "")
                    ' Without a label point, the name stays the object id's text with its
                    ' parentheses removed, and the empty PntLabType keeps LabStr as Nothing.
                    Dim labPnt As New SupExtEditor.PntLabType()

                    For Each pntLab As SupExtEditor.PntLabType In labLst
                        ' The first label point inside the polyline wins; any later labels inside
                        ' the same polyline stay in the list and can still be matched by another
                        ' polyline.
                        If SupExtMath.PntInPoly(pntLab.PntLoc, objPLn.GeometricExtents, nodArr, False) = True Then
                            labPnt = pntLab
                            Exit For
                        End If
                    Next

                    ' LabStr being Nothing means no label point was found, so the id-based name
                    ' from above is kept.
                    If Not labPnt.LabStr Is Nothing Then
                        ' Removing the matched label stops any later polyline, such as a nested
                        ' one, from taking the same name.
                        labLst.Remove(labPnt)
                        labStr = labPnt.LabStr
                        ' Spaces and characters such as angle brackets, slashes, colons, commas
                        ' and asterisks are stripped; for example, a label LOT 12/A becomes
                        ' LOT12A.
                        labStr = GenStrings.RemoveChars(labStr, "<>/\:;=|,*?` ")
                        ' A cleaned name that is already in use is replaced by an upper-case new
                        ' GUID, so label-derived names never collide; the id-based default does
                        ' not go through this check.
                        If plnLis.Contains(labStr) Then
                            labStr = Guid.NewGuid.ToString.ToUpper
                        End If
                    End If

                    Dim clsNam As String = ""
                    Dim prxNam As String = IIf(False, "Common|", "")

                    ' AddPolyline returning an invalid id is the only failure signal used here.
                    Dim plnId As ObjectId = Parcels.AddPolyline(prxNam & labStr, objPLn.ObjectId, clsNam)
                    If plnId.IsValid = True Then

                        ' Recording the name keeps later polylines in this run from reusing it.
                        plnLis.Add(labStr)

                        'Adds list of extension dictionary names!
                        For Each kvpNam As String In EntityData.TableList(plnId)
                            ' Table names come from the new parcel, while the data is read from
                            ' the source polyline's id, so only tables the parcel lists are
                            ' copied, and empty records are skipped.
                            Dim extRec As Dictionary(Of String, String) = EntityData.GetDataDict(objId, kvpNam)
                            If extRec.Count > 0 Then
                                Parcels.SetExtended(prxNam & labStr, extRec, Nothing)
                            End If
                        Next

                        ' Links the matched label object to the parcel; with no label match,
                        ' LabOid is whatever the empty PntLabType holds.
                        Parcels.ObjectAdd(labStr, labPnt.LabOid)

                    Else
                        'Could not set parcel!
                        objPLn.UpgradeOpen()
                        ' UpgradeOpen turns the read-only open into a write open, so colour index
                        ' 1 can be set on the failed polyline.
                        objPLn.ColorIndex = 1

                        ' Highlight adds on-screen emphasis on top of the colour change.
                        objPLn.Highlight()

                        ' Failed ids are kept for the draw-order move and the report after the
                        ' loop.
                        rmvLis.Add(objId)

                    End If

                End If

                ' The counter advances for every id, whether polyline or not, so the percentage
                ' reaches 100 at the end of the loop.
                intCur += 1

                '== Percentage progress value.
                tmePer = CType(intCur / totCnt * 100, Integer)

                '== Progress meter
                If tmePer <> tmePas Then
                    ' Status text changes only when the rounded percentage changes. With 8 ids,
                    ' the third gives 3/8*100 = 37.5, which CType rounds to 38 under banker's
                    ' rounding, and ids whose percentage repeats skip the refresh.
                    Call SetStatus(ActEdt, tmePer & "% Complete")
                    GenSystem.DoEvents()
                    tmePas = tmePer
                    GenSystem.DoEvents()
                End If

            Next

            Call EchoString(ActEdt, "DS> Converting Polyline Objects ... " & _
                    Now.Subtract(dtcSta).TotalSeconds.ToString("0.0000 Seconds"), True)

            GenSystem.DoEvents()
            ' Clearing the status removes the last percentage once conversion is done.
            Call SetStatus(ActEdt, "")
            GenSystem.DoEvents()

            ' MoveToTop runs inside traAll, so the draw-order change commits together with the
            ' colour changes.
            If rmvLis.Count > 0 Then
                '== Move Failed Objects To Top, Before Message!
                SupExtBlockRec.MoveToTop(modSpc, rmvLis)

                'Provide listing of invalid Ids to user for action!
                For Each objId As ObjectId In rmvLis
                    ' Each failed id is echoed through SupExtObjectId.AsString so the user can
                    ' find and deal with it.
                    Call EchoString(ActEdt, "DS> ObjectId " & _
                            SupExtObjectId.AsString(objId) & " Failed To Produce Parcel !!!", True)
                Next
            End If

            ' One commit covers the changes made through this transaction; an exception before it
            ' skips the commit, and disposing in Finally then discards them.
            traAll.Commit()
        Finally
            If Not traAll Is Nothing Then
                traAll.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Draws a traverse from deed calls. After a name and a starting point, it loops over direction
    ''' entries, each followed by a distance, with keywords for curves, ending, choosing or saving
    ''' the script file, and undoing the last segment. Each segment adds a Line or Arc to model
    ''' space, its end point to ParPnt, its id to ParObj, its script fields to scrLis, and the count
    ''' of those fields to ParNum. Undo relies on these lists staying aligned.
    ''' </summary>
    Public Sub DeedEntry()

        Call SetCommandHelp(ActEdt, "")

        ' totDis is the running traverse length used for the closure ratio; addDis holds the
        ' distance of the line being entered.
        Dim totDis As Double = 0.0
        Dim addDis As Double = 0.0
        Dim ParNum As New List(Of Integer)
        Dim ParPnt As New List(Of Point3d)
        Dim ParObj As New List(Of ObjectId)
        Dim ParScr As String = ""

        ' The script begins with the command word, then gets the name and start point; segment
        ' fields follow in entry order.
        Dim scrLis As New List(Of String)(New String() {"ParDedInp"})

        ' DateTimeKey supplies a default name from the current time, used both as the prompt
        ' default and as the file name.
        Dim strNam As String = GenDateTime.DateTimeKey(Nothing)

        ParScr = SupExtEditor.DwgPath(ActEdt) & strNam & ".scr"

        '== Allow User To Change Filename!
        Dim pmtStr As New PromptStringOptions(vbCrLf & "DS> Parcel Name: ")
        pmtStr.DefaultValue = strNam

        ' Any status other than OK, such as Escape, keeps the time-based default name.
        Dim getRes As PromptResult = ActEdt.GetString(pmtStr)
        If getRes.Status = PromptStatus.OK Then
            strNam = getRes.StringResult
        End If

        ' The path is rebuilt after the prompt so a typed name replaces the default file name in
        ' the drawing's folder.
        ParScr = SupExtEditor.DwgPath(ActEdt) & strNam & ".scr"

        Call EchoString(ActEdt, "DS> Default Script [" & ParScr & "]", True)

        scrLis.Add(strNam)

        Dim pmtPnt As New PromptPointOptions(vbCrLf & "DS> Starting Point: ")

        Dim pntRes As PromptPointResult = ActEdt.GetPoint(pmtPnt)

        ' Without a start point nothing is drawn, and only the final DrawClear runs.
        If pntRes.Status = PromptStatus.OK Then

            ParPnt.Add(pntRes.Value)

            Dim locEnd As Boolean = False

            ' DrawDot marks the current end of the traverse as temporary graphics, and
            ' UpdateScreen shows it before the next prompt.
            Call DrawDot(ActEdt, ParPnt(ParPnt.Count - 1), 8)
            Call ActEdt.UpdateScreen()
            Call EchoString(ActEdt, "DS> Output File [" & ParScr & "]", True)
            ' Start coordinates are written as X,Y using default Double formatting, with Z
            ' dropped.
            scrLis.Add(pntRes.Value.X.ToString & "," & pntRes.Value.Y.ToString)

            Do Until locEnd = True

                Dim bgnPnt As String = ""

                Dim maxObj As PromptKeywordOptions
                Dim maxRes As PromptResult
                ' GenUseAzi decides whether direction entries are read as azimuths or as quadrant
                ' bearings, both given as degrees, minutes and seconds packed into a decimal.
                Dim maxStr As String = IIf(GenUseAzi, "DS> Azimuth (DDD.MMSS)", "DS> Bearing (QDD.MMSS)")

                'Get valid direction distance pair!
                maxObj = New PromptKeywordOptions(vbCrLf & maxStr)
                ' AllowNone lets Enter end entry, and AllowArbitraryInput lets a typed direction
                ' come back in place of a keyword.
                maxObj.AllowNone = True
                maxObj.AllowArbitraryInput = True

                maxObj.Keywords.Add("Curve")

                ' End is offered only once the start point and at least two segment end points
                ' exist, so closure is never reported for a single segment.
                If ParPnt.Count > 2 Then
                    maxObj.Keywords.Add("End")
                End If

                maxObj.Keywords.Add("File")
                maxObj.Keywords.Add("Save")
                maxObj.Keywords.Add("Undo")

                maxRes = ActEdt.GetKeywords(maxObj)
                ' Enter, Escape or an error all end the loop without writing the script.
                If maxRes.Status = PromptStatus.OK Then
                    bgnPnt = maxRes.StringResult

                    Select Case bgnPnt

                        Case "Curve"

                            ' A curve needs an earlier segment because it uses the last two
                            ' traverse points; ParNum holds one entry per segment.
                            If ParNum.Count > 0 Then

                                Dim turObj As PromptKeywordOptions
                                Dim turRes As PromptResult

                                turObj = New PromptKeywordOptions(vbCrLf & "DS> Turning")
                                turObj.Keywords.Add("Left")
                                turObj.Keywords.Add("Right")

                                turRes = ActEdt.GetKeywords(turObj)
                                ' Left or Right sets the turn direction; only its first letter is
                                ' written to the script.
                                If turRes.Status = PromptStatus.OK Or turRes.Status = PromptStatus.Keyword Then

                                    Dim clkStr As String = turRes.StringResult

                                    Dim priOne As PromptDoubleOptions
                                    Dim priTwo As PromptDoubleOptions
                                    Dim curRes As PromptDoubleResult
                                    Dim curStr As String

                                    Call EchoString(ActEdt, vbCrLf & "DS> Bulge, Chord, Delta, Length, Radius, Tangent", True)
                                    Dim inpObj As New PromptKeywordOptions(vbCrLf & "DS> Method")
                                    ' Each two-letter code names the pair of values entered, using
                                    ' the initials of the echoed terms, and CR is set as the
                                    ' default keyword.
                                    Dim inpLis As New List(Of String)(New String() {"BC", "CD", "CR", "DL", "DR", "DT", "LR", "RT"})
                                    For Each inpStr As String In inpLis
                                        inpObj.Keywords.Add(inpStr)
                                    Next
                                    inpObj.Keywords.Default = "CR"

                                    Dim inpRes As PromptResult = ActEdt.GetKeywords(inpObj)
                                    If inpRes.Status = PromptStatus.OK Then
                                        'Check for type of curve definition string!
                                        priOne = New PromptDoubleOptions(vbCrLf & "DS> Parameter One:")
                                        ' Both parameters are read as plain doubles; any angle
                                        ' among them is packed DMS and is converted per method
                                        ' below.
                                        curRes = ActEdt.GetDouble(priOne)

                                        If curRes.Status = PromptStatus.OK Then

                                            priTwo = New PromptDoubleOptions(vbCrLf & "DS> Parameter Two:")
                                            Dim parRes As PromptDoubleResult = ActEdt.GetDouble(priTwo)
                                            If parRes.Status = PromptStatus.OK Then

                                                curStr = inpRes.StringResult()

                                                Dim priVal As Double = curRes.Value
                                                Dim secVal As Double = parRes.Value

                                                ' curEnt is the current end of the traverse and
                                                ' cirCen the point before it; both go to the
                                                ' CircularArcBy builder along with the turn
                                                ' direction.
                                                Dim curEnt As Point3d = ParPnt(ParPnt.Count - 1)
                                                Dim cirCen As Point3d = ParPnt(ParPnt.Count - 2)

                                                Dim cirArc As New CircularArc3d

                                                Select Case curStr

                                                    Case "BC"

                                                        cirArc = CircularArcBy.BulgeChord(curEnt, cirCen, priVal, secVal, _
                                                                 ExtCircularArc.TurnFromString(clkStr))

                                                    Case "CD"

                                                        ' In CD the delta is the second value, so only
                                                        ' secVal is converted from DMS to decimal degrees,
                                                        ' while DL, DR and DT convert priVal instead.
                                                        secVal = GenConvert.Dms2DD(secVal.ToString)

                                                        cirArc = CircularArcBy.ChordDelta(curEnt, cirCen, priVal, secVal, _
                                                                 ExtCircularArc.TurnFromString(clkStr))

                                                    Case "CR"

                                                        cirArc = CircularArcBy.ChordRadius(curEnt, cirCen, priVal, secVal, _
                                                                 ExtCircularArc.TurnFromString(clkStr))

                                                    Case "DL"

                                                        priVal = GenConvert.Dms2DD(priVal.ToString)

                                                        cirArc = CircularArcBy.DeltaLength(curEnt, cirCen, priVal, secVal, _
                                                                 ExtCircularArc.TurnFromString(clkStr))

                                                    Case "DR"

                                                        priVal = GenConvert.Dms2DD(priVal.ToString)

                                                        cirArc = CircularArcBy.DeltaRadius(curEnt, cirCen, priVal, secVal, _
                                                                 ExtCircularArc.TurnFromString(clkStr))

                                                    Case "DT"

                                                        priVal = GenConvert.Dms2DD(priVal.ToString)

                                                        cirArc = CircularArcBy.DeltaTangent(curEnt, cirCen, priVal, secVal, _
                                                                 ExtCircularArc.TurnFromString(clkStr))

                                                    Case "LR"

                                                        cirArc = CircularArcBy.LengthRadius(curEnt, cirCen, priVal, secVal, _
                                                                 ExtCircularArc.TurnFromString(clkStr))

                                                    Case "RT"

                                                        cirArc = CircularArcBy.RadiusTangent(curEnt, cirCen, priVal, secVal, _
                                                                 ExtCircularArc.TurnFromString(clkStr))

                                                    Case Else

                                                        Call EchoString(ActEdt, "DS> Curve Parameter Mismatch, Contact AlreMex !!!", True)

                                                End Select

                                                ' Temporary markers are cleared before the arc is
                                                ' added, so the new end dot is the only one left.
                                                Call DrawClear(ActEdt)

                                                Dim crvTra As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                                                Try
                                                    Dim modSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                                                    '== Add Circular Arc to model space and subsequently transaction!
                                                    Dim objArc As Arc = SupExtBlockRec.AddArc(modSpc, cirArc)
                                                    ' The id, end point and length are captured before
                                                    ' the Arc object is disposed, and the end point
                                                    ' becomes the start of the next segment.
                                                    ParObj.Add(objArc.ObjectId)
                                                    ParPnt.Add(objArc.EndPoint)
                                                    totDis = totDis + objArc.Length
                                                    objArc.Dispose()

                                                    crvTra.Commit()
                                                Finally
                                                    If Not crvTra Is Nothing Then
                                                        'Important to dispose of what's created!
                                                        crvTra.Dispose()
                                                    End If
                                                End Try

                                                ' ParPnt.Last is the arc end point just added.
                                                Call DrawDot(ActEdt, ParPnt.Last, 8)
                                                Call ActEdt.UpdateScreen()

                                                ' Five script entries are written: C, the turn
                                                ' letter, the method code and the two values, with
                                                ' angles already in decimal degrees; this is why
                                                ' ParNum records 5 for Undo.
                                                scrLis.Add("C")
                                                scrLis.Add(clkStr.Substring(0, 1))
                                                scrLis.Add(curStr)
                                                scrLis.Add(CStr(priVal))
                                                scrLis.Add(CStr(secVal))

                                                ParNum.Add(5)

                                            End If
                                        End If
                                    End If
                                End If

                            Else
                                Call EchoString(ActEdt, "DS> First segment cannot be a curve !!!", True)
                            End If

                        ' End appends E, reports the misclosure from the last point back to the
                        ' start, writes the report as script comment lines, and saves the file
                        ' unless it is in use.
                        Case "End"

                            scrLis.Add("E")

                            Dim cloAzi As Double = SupExtMath.Azimuth(ParPnt(ParPnt.Count - 1), ParPnt(0))
                            Dim cloDis As Double = SupExtMath.Distance(ParPnt(ParPnt.Count - 1), ParPnt(0), False)
                            Dim cloRat As Integer = 0
                            ' The closure ratio is total length over misclosure, capped at
                            ' Integer.MaxValue before the cast. For example, 1000.0 over 0.05
                            ' gives 20000, shown as 1/20000, while an exact closure leaves 0.
                            If cloDis > 0 Then cloRat = CType(Math.Min(totDis / cloDis, Integer.MaxValue), Integer)

                            Dim cloStr As String = "CloAzi: " & GenFormat.FmtDmsAng(cloAzi, 0) & " CloDis: " & cloDis.ToString("n4")
                            Dim clrStr As String = "TotDis: " & totDis.ToString("n4") & " CloRat: 1/" & cloRat.ToString

                            Call EchoString(ActEdt, "DS> " & cloStr, True)
                            Call EchoString(ActEdt, "DS> " & clrStr, True)

                            ' A leading semicolon makes these report lines comments in the script.
                            scrLis.Add("; " & cloStr)
                            scrLis.Add("; " & clrStr)

                            ' If the file is in use, the script is not written, yet the loop still
                            ' ends.
                            If GenSystem.FileInUse(ParScr) = False Then
                                Call GenStrings.SaveFile(scrLis, ParScr)
                                Call EchoString(ActEdt, "DS> Output file created/updated.", True)
                            Else
                                Call EchoString(ActEdt, "DS> Output file locked, script running?", True)
                            End If

                            locEnd = True

                        ' File only picks a new path; nothing is written until Save or End.
                        Case "File"

                            'Need to allow changing of script file!
                            Dim datDlg As New SaveFileDialog

                            Try
                                datDlg.Filter = "CAD Script Files (*.scr)|*.scr"
                                datDlg.Title = "Specify Script File"
                                ' OverwritePrompt is off because choosing an existing script here
                                ' does not write to it yet.
                                datDlg.OverwritePrompt = False
                                datDlg.FileName = ParScr

                                'Correctly get results of savefiledialog!
                                If datDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                                    ParScr = datDlg.FileName
                                    Call EchoString(ActEdt, "DS> Output File [" & ParScr & "]", True)
                                End If
                            Finally
                                If Not datDlg Is Nothing Then
                                    datDlg.Dispose()
                                End If
                            End Try  'Handle DatDlg 

                        Case "Save"

                            ' Save writes the script so far, without closure lines, and the loop
                            ' continues; unlike End, it does not check whether the file is in use.
                            Call GenStrings.SaveFile(scrLis, ParScr)

                        Case "Undo"

                            ' Undo acts only when a segment exists, so the start point in ParPnt
                            ' is never removed.
                            If ParObj.Count > 0 Then

                                Dim objCnt As Integer = ParObj.Count

                                Call EchoString(ActEdt, "DS> Removing Segment " & objCnt & " ... ", False)

                                Call DrawClear(ActEdt)

                                Using undTra As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                    ' The last segment is opened for write as a Curve so lines and
                                    ' arcs are handled alike, and its full length is the distance
                                    ' at its end parameter.
                                    Dim undCrv As Curve = ParObj(ParObj.Count - 1).GetObject(OpenMode.ForWrite)
                                    totDis = totDis - undCrv.GetDistanceAtParameter(undCrv.EndParam)
                                    undCrv.Erase()
                                    undTra.Commit()
                                End Using
                                ParObj.RemoveAt(ParObj.Count - 1)
                                ' ParNum gives how many script fields that segment wrote, 2 for a
                                ' line or 5 for a curve, so exactly those trailing entries are
                                ' removed.
                                Dim fldCnt As Integer = ParNum(ParNum.Count - 1)
                                scrLis.RemoveRange(scrLis.Count - fldCnt, fldCnt)
                                ParNum.RemoveAt(ParNum.Count - 1)
                                ParPnt.RemoveAt(ParPnt.Count - 1)

                                ' The dot is redrawn at the new traverse end because DrawClear
                                ' removed all markers.
                                Call DrawDot(ActEdt, ParPnt(ParPnt.Count - 1), 8)

                                Call EchoString(ActEdt, "DS> Removing Segment " & objCnt & " ... Done.", True)

                            End If

                        Case Else

                            ' Text that is not a keyword is taken as a direction and converted to
                            ' an azimuth in decimal degrees, either directly from DMS or from a
                            ' quadrant bearing.
                            Dim dirAng As Double = IIf(GenUseAzi, GenConvert.Dms2DD(bgnPnt), GenConvert.BrgQua2Az(bgnPnt))

                            Call DrawClear(ActEdt)
                            ' DrawPointer shows the entered direction from the current end before
                            ' the distance is asked.
                            Call DrawPointer(ActEdt, ParPnt(ParPnt.Count - 1), dirAng, 8)

                            Dim pmtDis As New PromptStringOptions(vbCrLf & "DS> Distance:")
                            Dim disRes As PromptResult = ActEdt.GetString(pmtDis)
                            If disRes.Status = PromptStatus.OK Then
                                Dim disStr As String = disRes.StringResult.ToUpper
                                ' IsNumeric is checked on the raw text, and a plain number is used
                                ' directly as the distance.
                                If IsNumeric(disRes.StringResult) = True Then
                                    addDis = GenStrings.ToDouble(disStr)
                                Else

                                    'Convert disStr to real distance, then store!
                                    Dim dbsTra As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                                    Try
                                        ' Project details supply the unit code used to scale
                                        ' chains, links and rods into drawing units.
                                        Dim modPrj As Project.PrjDatRec = Project.SystemDetails("")

                                        Dim uniVal As Integer = modPrj.UniVal

                                        Dim strCat As String = ""   'Concatenated string segments.

                                        Dim curDis As String = ""
                                        Dim leftDis As String = ""
                                        Dim rightDis As String = ""

                                        ' Characters collect until a unit letter: C closes a chain
                                        ' value, L a link value and R a rod value. For 3C25L this
                                        ' gives curDis 3 and leftDis 25. Digits after the last
                                        ' letter are dropped, and a repeated letter keeps only its
                                        ' last value.
                                        For subStr As Integer = 1 To disStr.Length
                                            Dim curChar As String = disStr.Substring(subStr - 1, 1)
                                            Select Case curChar
                                                Case "C"
                                                    curDis = strCat
                                                    strCat = ""
                                                Case "L"
                                                    leftDis = strCat
                                                    strCat = ""
                                                Case "R"
                                                    rightDis = strCat
                                                    strCat = ""
                                                Case Else
                                                    strCat = strCat & curChar
                                            End Select
                                        Next subStr

                                        ' addDis is rebuilt from zero as the sum of each present
                                        ' part times the UnitScale for its unit, so 3 chains plus
                                        ' 25 links become one distance.
                                        addDis = 0
                                        If GenStrings.IsValid(curDis) = True Then
                                            addDis = addDis + _
                                                     GenStrings.ToDouble(curDis) * _
                                                     SupExtUnits.UnitScale(SupExtUnits.UnitTypes.Chains, uniVal)

                                        End If
                                        If GenStrings.IsValid(leftDis) = True Then
                                            addDis = addDis + _
                                                     GenStrings.ToDouble(leftDis) * _
                                                     SupExtUnits.UnitScale(SupExtUnits.UnitTypes.Links, uniVal)
                                        End If
                                        If GenStrings.IsValid(rightDis) = True Then
                                            addDis = addDis + _
                                                     GenStrings.ToDouble(rightDis) * _
                                                     SupExtUnits.UnitScale(SupExtUnits.UnitTypes.Rods, uniVal)
                                        End If

                                        ' The converted value is echoed so the user can check it
                                        ' as the line is drawn.
                                        Call EchoString(ActEdt, "DS> Converted Distance: " & addDis.ToString("0.000"), True)

                                        dbsTra.Commit()
                                    Finally
                                        If Not dbsTra Is Nothing Then dbsTra.Dispose()
                                    End Try

                                End If

                                Call DrawClear(ActEdt)

                                'Add Either Bearing or Azimuth and distance to list!
                                scrLis.Add(bgnPnt)
                                ' The direction is written as typed and the distance as converted,
                                ' two fields that match the 2 recorded in ParNum.
                                scrLis.Add(addDis.ToString)

                                ParNum.Add(2)

                                Dim linTra As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                                Try

                                    Dim modSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                                    Dim newLin As New Line

                                    newLin.SetDatabaseDefaults()
                                    newLin.StartPoint = ParPnt(ParPnt.Count - 1)
                                    ' PntPolar places the end point addDis along dirAng from the
                                    ' current end, and that end then starts the next call.
                                    newLin.EndPoint = SupExtMath.PntPolar(ParPnt(ParPnt.Count - 1), dirAng, _
                                                      addDis, Double.MinValue)
                                    modSpc.AppendEntity(newLin)

                                    ' Registering the new line with the transaction makes it part
                                    ' of the database on commit; its id and end point are stored
                                    ' before the wrapper is disposed.
                                    linTra.AddNewlyCreatedDBObject(newLin, True)

                                    ParObj.Add(newLin.ObjectId)
                                    ParPnt.Add(newLin.EndPoint)

                                    newLin.Dispose()

                                    linTra.Commit()
                                Finally
                                    If Not linTra Is Nothing Then linTra.Dispose()
                                End Try

                                Call DrawDot(ActEdt, ParPnt(ParPnt.Count - 1), 8)

                                ' totDis grows only after the line is added, so Undo and the
                                ' closure report work from the same running total.
                                totDis = totDis + addDis

                            Else
                                ' A cancelled distance prompt ends the whole traverse.
                                locEnd = True
                            End If

                    End Select
                Else
                    locEnd = True
                End If
            Loop
        End If

        ' DrawClear runs on every exit path to remove temporary dots and pointers.
        Call DrawClear(ActEdt)

    End Sub

    ''' <summary>
    ''' Draws a closed setback outline inside a parcel. The user picks the parcel's MText label and
    ''' four points marking where the front and rear begin and end. Each parcel side between those
    ''' points is offset by its setback, and the offset sides are intersected pairwise, trimmed to
    ''' their corners, joined and closed. Keywords change the three setback distances, and Escape
    ''' ends the command.
    ''' </summary>
    Public Sub SetbackOffsets()

        Call SetCommandHelp(ActEdt, "")

        'Need to save this stuff for future use!
        Dim frtOfs As Double
        Dim sidOfs As Double
        Dim bakOfs As Double

        Dim keyNam As String = "ParSetBak"

        ' Stored setbacks are read under key ParSetBak, with defaults of 15, 5 and 25 for front,
        ' side and rear.
        frtOfs = GenRegistry.RegGetValue("MapWorks", keyNam, "FrtOfs", 15.0)
        sidOfs = GenRegistry.RegGetValue("MapWorks", keyNam, "SidOfs", 5.0)
        bakOfs = GenRegistry.RegGetValue("MapWorks", keyNam, "BakOfs", 25.0)

        Dim exitSub As Boolean = False

        ' The loop repeats until an outline is drawn or selection is cancelled; a cancelled point
        ' prompt or a failed group lookup returns to parcel selection.
        Do Until exitSub = True

            Call EchoString(ActEdt, String.Format("DS> Front:{0}, Side:{1}, Rear:{2}", _
                                     frtOfs.ToString("0.0"), _
                                     sidOfs.ToString("0.0"), _
                                     bakOfs.ToString("0.0")), True)

            Dim pmtObjOpt As New PromptEntityOptions(vbLf & "DS> Select Parcel: ")
            pmtObjOpt.SetRejectMessage(vbLf & "DS> Selection Error !")

            'Adding keywords for general control ...
            pmtObjOpt.Keywords.Add("Front")
            pmtObjOpt.Keywords.Add("Side")
            pmtObjOpt.Keywords.Add("Rear")

            ' Only MText can be picked, and the True flag requires the exact MText class.
            pmtObjOpt.AddAllowedClass(GetType(MText), True)

            Dim pmtObjRes As PromptEntityResult = ActEdt.GetEntity(pmtObjOpt)
            If pmtObjRes.Status = PromptStatus.OK Then

                ' OSMODE is saved so it can be restored, and setting it to 1 turns on endpoint
                ' snapping so the chosen points land on parcel vertices.
                Dim ordNum As Short = Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("OSMODE")

                Call EchoString(ActEdt, "DS> Osnap set to EndPoint ...", True)

                Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("OSMODE", 1)

                Dim pmtFrnBeg As New PromptPointOptions(vbCrLf & "DS> Front Begins: ")
                pmtFrnBeg.UseBasePoint = True
                ' Each point prompt rubber-bands from the picked label point.
                pmtFrnBeg.BasePoint = pmtObjRes.PickedPoint
                Dim rltFrnBeg As PromptPointResult = ActEdt.GetPoint(pmtFrnBeg)
                If rltFrnBeg.Status = PromptStatus.OK Then

                    Dim pmtFrnEnd As New PromptPointOptions(vbCrLf & "DS> Front Ends: ")
                    pmtFrnEnd.UseBasePoint = True
                    pmtFrnEnd.BasePoint = pmtObjRes.PickedPoint
                    Dim pmtFrnRes As PromptPointResult = ActEdt.GetPoint(pmtFrnEnd)
                    If pmtFrnRes.Status = PromptStatus.OK Then

                        Dim pmtBakBeg As New PromptPointOptions(vbCrLf & "DS> Rear Begins: ")
                        pmtBakBeg.UseBasePoint = True
                        pmtBakBeg.BasePoint = pmtObjRes.PickedPoint
                        Dim rltBakBeg As PromptPointResult = ActEdt.GetPoint(pmtBakBeg)
                        If rltBakBeg.Status = PromptStatus.OK Then

                            Dim pmtBakEnd As New PromptPointOptions(vbCrLf & "DS> Rear Ends: ")
                            pmtBakEnd.UseBasePoint = True
                            pmtBakEnd.BasePoint = pmtObjRes.PickedPoint
                            Dim rltBakEnd As PromptPointResult = ActEdt.GetPoint(pmtBakEnd)
                            If rltBakEnd.Status = PromptStatus.OK Then

                                Dim parDat As New Parcels.ParcelInfo()

                                Using newTra As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                                    Dim modSpc As BlockTableRecord = _
                                        SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                                    'Employ provided Parcel selection testing for identifying parcel ...
                                    Dim selMtx As MText = _
                                        pmtObjRes.ObjectId.GetObject(OpenMode.ForRead)

                                    ' The label must belong to exactly one group; that group's
                                    ' name, minus its first five characters, is the parcel name
                                    ' passed to GetData.
                                    Dim strLis As List(Of String) = SupExtGroup.GroupOwners(selMtx.ObjectId)
                                    If strLis.Count = 1 Then
                                        parDat = Parcels.GetData(strLis(0).Substring(5), False)
                                    Else
                                        Call EchoString(ActEdt, "DS> Selection Error !", True)
                                        Call Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("OSMODE", ordNum)
                                        ' Continue Do leaves the Using block, so the transaction
                                        ' is disposed without a commit, after OSMODE has been
                                        ' restored.
                                        Continue Do
                                    End If

                                    ' The parcel polyline is made clockwise so every side piece
                                    ' runs in the same direction before offsetting.
                                    If SupExtPolyline.Clockwise(parDat.PlnObj) = False Then
                                        Call SupExtPolyline.Reverse(parDat.PlnObj)
                                    End If

                                    Dim pltLis As New List(Of Curve)

                                    Dim curVrt As New List(Of Vertex3d)
                                    Dim allVrt As List(Of Vertex3d) = GenFigures.GetData(parDat.PlnObj)

                                    ' Ending the list with the front start again makes four
                                    ' consecutive point pairs: front, first side, rear, second
                                    ' side.
                                    Dim pntLis As New List(Of Point3d)(New Point3d() {rltFrnBeg.Value, pmtFrnRes.Value, _
                                                                                      rltBakBeg.Value, rltBakEnd.Value, rltFrnBeg.Value})

                                    ' Setbacks line up with those pairs by index: front, side,
                                    ' rear, side.
                                    Dim ofsLis As New List(Of Double)(New Double() {frtOfs, sidOfs, bakOfs, sidOfs})
                                    Dim ptrCnt As Integer
                                    For ptrCnt = 0 To pntLis.Count - 2
                                        Dim bgnPnt As Point3d = pntLis(0 + ptrCnt)
                                        Dim endPnt As Point3d = pntLis(1 + ptrCnt)
                                        ' A fresh copy of the parcel vertices for each side is
                                        ' re-based by SetOrigin at that side's start point before
                                        ' the temporary polyline is built from it.
                                        curVrt = New List(Of Vertex3d)(allVrt)
                                        Call Vertex3dList.SetOrigin(curVrt, bgnPnt)
                                        Dim newPly As New Polyline
                                        Try
                                            newPly.SetDatabaseDefaults()
                                            Dim vrtInd As Integer
                                            For vrtInd = 0 To curVrt.Count - 1
                                                newPly.AddVertexAt(vrtInd, SupExtPoint3d.To2D(curVrt(vrtInd).Point), curVrt(vrtInd).Bulge, 0.0, 0.0)
                                            Next
                                            Dim pntCol As New Point3dCollection
                                            pntCol.Add(bgnPnt)
                                            pntCol.Add(endPnt)
                                            ' The temporary polyline is split at the side's start
                                            ' and end points, and only the first piece is offset.
                                            Dim crvCol As DBObjectCollection = newPly.GetSplitCurves(pntCol)
                                            Try
                                                If crvCol.Count > 0 Then
                                                    Dim splCrv As Curve = crvCol(0)
                                                    Try
                                                        ' Only the first offset curve is used; a clone is
                                                        ' kept because the offset, split and temporary
                                                        ' objects are disposed here.
                                                        Dim offCol As DBObjectCollection = splCrv.GetOffsetCurves(ofsLis(ptrCnt))
                                                        Dim offCrv As Curve = offCol(0)
                                                        Try
                                                            pltLis.Add(DirectCast(offCrv.Clone, Curve))
                                                        Finally
                                                            If Not offCrv Is Nothing Then offCrv.Dispose()
                                                        End Try
                                                    Finally
                                                        If Not splCrv Is Nothing Then splCrv.Dispose()
                                                    End Try
                                                    For Each spnCrv As Curve In crvCol
                                                        spnCrv.Dispose()
                                                    Next
                                                End If
                                            Finally
                                                If Not crvCol Is Nothing Then crvCol.Dispose()
                                            End Try
                                        Finally
                                            If Not newPly Is Nothing Then newPly.Dispose()
                                        End Try
                                    Next

                                    ' The parcel polyline from GetData is disposed and parDat
                                    ' reset once every side has been offset.
                                    Call parDat.PlnObj.Dispose()
                                    parDat = New Parcels.ParcelInfo()

                                    ' The outline is built only when all four sides produced an
                                    ' offset; otherwise the transaction commits with nothing added
                                    ' and the command still ends.
                                    If pltLis.Count = 4 Then

                                        'Should traverse sides and find trimming intersections ...
                                        Dim frtCrv As Curve = pltLis(0)
                                        Dim sidOne As Curve = pltLis(1)
                                        Dim bakCrv As Curve = pltLis(2)
                                        Dim sidTwo As Curve = pltLis(3)

                                        Dim objLis As New List(Of ObjectId)

                                        'Frt->Sid
                                        Dim intCol As New Point3dCollection
                                        Dim pntSIN As Point3d
                                        ' ExtendBoth lets offset sides that stop short of each
                                        ' other still meet, and where several intersections exist,
                                        ' the one nearest the first curve's end becomes the
                                        ' corner.
                                        frtCrv.IntersectWith(sidOne, Intersect.ExtendBoth, intCol, IntPtr.Zero, IntPtr.Zero)
                                        If intCol.Count > 0 Then
                                            pntSIN = SupExtPoint3d.ClosestTo(SupExtPntCollection.ToList3D(intCol), frtCrv.EndPoint, 0.0)
                                        End If

                                        'Sid->Bak
                                        Dim pntBIN As Point3d
                                        intCol.Clear()
                                        sidOne.IntersectWith(bakCrv, Intersect.ExtendBoth, intCol, IntPtr.Zero, IntPtr.Zero)
                                        If intCol.Count > 0 Then
                                            pntBIN = SupExtPoint3d.ClosestTo(SupExtPntCollection.ToList3D(intCol), sidOne.EndPoint, 0.0)
                                        End If

                                        'Bak->Sid
                                        Dim pntSOU As Point3d
                                        intCol.Clear()
                                        bakCrv.IntersectWith(sidTwo, Intersect.ExtendBoth, intCol, IntPtr.Zero, IntPtr.Zero)
                                        If intCol.Count > 0 Then
                                            pntSOU = SupExtPoint3d.ClosestTo(SupExtPntCollection.ToList3D(intCol), bakCrv.EndPoint, 0.0)
                                        End If

                                        'Sid->Frt
                                        Dim pntFOU As Point3d
                                        intCol.Clear()
                                        sidTwo.IntersectWith(frtCrv, Intersect.ExtendBoth, intCol, IntPtr.Zero, IntPtr.Zero)
                                        If intCol.Count > 0 Then
                                            pntFOU = SupExtPoint3d.ClosestTo(SupExtPntCollection.ToList3D(intCol), sidTwo.EndPoint, 0.0)
                                        End If

                                        Dim crvCnt As Integer = 0

                                        ' Each pair holds one side's two corners, in the same
                                        ' order as pltLis, so crvCnt steps through sides and pairs
                                        ' together.
                                        Dim trmLis As New List(Of SupExtPoint3d.Point3dPair)
                                        trmLis.Add(New SupExtPoint3d.Point3dPair(pntFOU, pntSIN))
                                        trmLis.Add(New SupExtPoint3d.Point3dPair(pntSIN, pntBIN))
                                        trmLis.Add(New SupExtPoint3d.Point3dPair(pntBIN, pntSOU))
                                        trmLis.Add(New SupExtPoint3d.Point3dPair(pntSOU, pntFOU))

                                        For Each pntPrs As SupExtPoint3d.Point3dPair In trmLis

                                            ' Corners are snapped onto the side, extending it
                                            ' where needed, so parameter lookup and splitting work
                                            ' on that curve.
                                            pntPrs.Item1 = pltLis(crvCnt).GetClosestPointTo(pntPrs.Item1, True)
                                            pntPrs.Item2 = pltLis(crvCnt).GetClosestPointTo(pntPrs.Item2, True)

                                            Dim parBgn As Double = pltLis(crvCnt).GetParameterAtPoint(pntPrs.Item1)
                                            Dim parEnd As Double = pltLis(crvCnt).GetParameterAtPoint(pntPrs.Item2)

                                            Dim pntCol As New Point3dCollection
                                            ' Split points are passed in increasing parameter
                                            ' order. Only then does one split piece run from the
                                            ' first corner to the second.
                                            If (parEnd > parBgn) Then
                                                pntCol.Add(pntPrs.Item1)
                                                pntCol.Add(pntPrs.Item2)
                                            Else
                                                pntCol.Add(pntPrs.Item2)
                                                pntCol.Add(pntPrs.Item1)
                                            End If

                                            Using crvCol As DBObjectCollection = pltLis(crvCnt).GetSplitCurves(pntCol)
                                                For Each trmCrv As Curve In crvCol
                                                    ' Only the piece whose ends match both corners,
                                                    ' within the tolerance, is kept and added to model
                                                    ' space. The others are dropped with the collection.
                                                    If trmCrv.StartPoint.IsEqualTo(pntCol(0)) Then
                                                        If trmCrv.EndPoint.IsEqualTo(pntCol(1)) Then
                                                            ' AppendEntity returns the id kept for joining, and
                                                            ' AddNewlyCreatedDBObject places the piece under the
                                                            ' transaction.
                                                            objLis.Add(modSpc.AppendEntity(trmCrv))
                                                            newTra.AddNewlyCreatedDBObject(trmCrv, True)
                                                        End If
                                                    End If
                                                Next
                                            End Using

                                            crvCnt += 1

                                        Next

                                        ' The first trimmed side is the join target and the rest
                                        ' are joined to it; JoinEntities returns indexes into
                                        ' crvLis for the pieces that failed.
                                        Dim lstEnt As Entity = objLis(0).GetObject(OpenMode.ForRead)
                                        objLis.RemoveAt(0)
                                        Dim crvLis As New List(Of Entity)
                                        For Each objId As ObjectId In objLis
                                            crvLis.Add(objId.GetObject(OpenMode.ForRead))
                                        Next

                                        Dim jolLst As IntegerCollection = _
                                        SupExtEditor.JoinEntities(lstEnt, crvLis.ToArray)

                                        'Erase Any Curves Which Could Not Be Joined!
                                        For iPtr As Integer = 0 To jolLst.Count - 1
                                            Dim curEnt As Entity = crvLis(jolLst(iPtr))
                                            Call curEnt.Erase()
                                        Next

                                        ' The joined result is cast to Polyline and closed so the
                                        ' last corner links back to the first.
                                        Dim plnObj As Polyline = lstEnt
                                        plnObj.Closed = True

                                    End If


                                    newTra.Commit()          'Commit everything.

                                End Using

                                ' A finished outline ends the loop, and OSMODE is restored just
                                ' below, as it is after a cancelled point prompt.
                                exitSub = True

                            End If
                        End If

                    End If
                End If

                Call Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("OSMODE", ordNum)


            ElseIf pmtObjRes.Status = PromptStatus.Keyword Then
                ' Each keyword prompts for a distance; an accepted value is used at once and saved
                ' to the registry for later runs.
                Select Case pmtObjRes.StringResult
                    Case "Front"
                        Dim pmtInp As New PromptDistanceOptions(vbCrLf & "DS> Front Setback:")
                        Dim pmtOut As PromptDoubleResult = ActEdt.GetDistance(pmtInp)
                        If pmtOut.Status = PromptStatus.OK Then
                            frtOfs = pmtOut.Value
                            Call GenRegistry.RegPutValue("MapWorks", keyNam, "FrtOfs", frtOfs)
                        End If
                    Case "Side"
                        Dim pmtInp As New PromptDistanceOptions(vbCrLf & "DS> Side Setback:")
                        Dim pmtOut As PromptDoubleResult = ActEdt.GetDistance(pmtInp)
                        If pmtOut.Status = PromptStatus.OK Then
                            sidOfs = pmtOut.Value
                            Call GenRegistry.RegPutValue("MapWorks", keyNam, "SidOfs", sidOfs)
                        End If
                    Case "Rear"
                        Dim pmtInp As New PromptDistanceOptions(vbCrLf & "DS> Rear Setback:")
                        Dim pmtOut As PromptDoubleResult = ActEdt.GetDistance(pmtInp)
                        If pmtOut.Status = PromptStatus.OK Then
                            bakOfs = pmtOut.Value
                            Call GenRegistry.RegPutValue("MapWorks", keyNam, "BakOfs", bakOfs)
                        End If
                End Select
            ElseIf pmtObjRes.Status = PromptStatus.Cancel Then
                ' Escape at parcel selection ends the command; other statuses loop back to the
                ' prompt.
                exitSub = True
            End If

        Loop

    End Sub

End Module
