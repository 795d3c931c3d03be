' Adds editor commands that work on a pipe network drawn as mlines (pipes) and block references
' (structures), whose sizes, elevations and names are held in extended data read and written
' through ComPipes and SupExtEntity. Each command follows the same path: it selects objects, asks
' keyword or value prompts, and then makes all edits inside one transaction that is committed at
' the end. Prompt defaults are read from the registry under MapWorks, and the answers are written
' back there once the prompts succeed, so the next run offers the last choice. The editor,
' database and model space come from the shared ActEdt, ActDbs and ActSpc values.
Imports System.Data
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices.Document
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.Database
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows

Imports System.Collections.Generic

Imports LibGarnonor35.Utils
Imports LibGarnonor35.Framework

Imports DotNetSupp
Imports DotNetSupp.GenArcHelper
Imports DotNetSupp.GenDataTable
Imports DotNetSupp.GenDouble
Imports DotNetSupp.GenEnum
Imports DotNetSupp.GenFileAndFolder
Imports DotNetSupp.GenOracleDataProvider
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenT4DataTable
Imports DotNetSupp.GenVariant
Imports DotNetSupp.GlobalConstants
Imports DotNetSupp.GlobalEnumerators
Imports DotNetSupp.GlobalVariables
Imports DotNetSupp.SupConstants
Imports DotNetSupp.SupDelegates
Imports DotNetSupp.SupEnumerators
Imports DotNetSupp.SupVariables

''' <summary>
''' Pipe commands. Wherever elevations or sizes are needed they are read through
''' ComPipes.PipeGetInfo rather than from the mline's own vertices.
''' </summary>
Public Module PipCmdUtils
    ''' <summary>
    ''' Joins the selected pipes into one run in plan and draws a single 3D polyline along it, with
    ''' each pipe's ends raised or lowered to the chosen level of the pipe wall.
    ''' </summary>
    Public Sub Connect()
        SetCommandHelp(ActEdt, "")

        'Select all pipes for further processing
        Dim aPipes As List(Of ObjectId) = ComPipes.PipesSelect(ActEdt)

        'Processing either acts of of action table or one by one
        If aPipes.Count > 1 Then
            ' Two or more pipes are needed; a single pipe or an empty pick falls through to the
            ' message at the end.
            ActEdt.WriteMessage(vbLf & "DS> Total of [" & aPipes.Count.ToString & "] pipes found.")

            'Load elevation - primary option
            Dim K As PromptKeywordOptions = New PromptKeywordOptions(vbCrLf & "DS> Elevations:")
            K.Keywords.Add("Bottom")
            K.Keywords.Add("Center")
            K.Keywords.Add("Invert")
            K.Keywords.Add("Obvert")
            K.Keywords.Add("Top")
            ' The default is the keyword saved on the last run, or Invert the first time.
            K.Keywords.Default =
                    RegGetValue("MapWorks", "PipConFea", "PriOpt",
                    "Invert")
            Dim PriOpt As PromptResult = ActEdt.GetKeywords(K)

            ' A cancel here ends the command with nothing saved or drawn.
            If PriOpt.Status = PromptStatus.OK Then
                'Starting with first structure pipes
                Dim aVer As New List(Of Vertex3d)
                Dim oVer As ObjectId = ObjectId.Null
                ' Only the first letter drives the level choice below; Invert gives "I", which
                ' matches no case and leaves the offset at zero.
                Dim sPri As String = PriOpt.StringResult.Substring(0, 1)

                'Save keywords now
                RegPutValue("MapWorks", "PipConFea", "PriOpt", PriOpt.StringResult)

                Using acTrGen As Transaction =
                    ActDbs.TransactionManager.StartTransaction

                    Dim aVertex As New List(Of Point3d)
                    Dim allSegments As List(Of Segment) = New List(Of Segment)

                    Dim oMli As Mline
                    Dim Beg3d, End3d As Point3d
                    Dim iMli, iVer As Integer
                    ' The first pass uses plan geometry only: each mline's first two vertices
                    ' become one segment, whatever vertices follow them.
                    For iMli = 0 To aPipes.Count - 1
                        oMli = aPipes(iMli).GetObject(OpenMode.ForRead)
                        Beg3d = oMli.VertexAt(0)
                        End3d = oMli.VertexAt(1)
                        allSegments.Add(New Segment(Beg3d, End3d))
                    Next

                    ' Only the first run returned by JoinVectors is used; a pipe adds vertices
                    ' only if one leg of that run matches it in plan below.
                    Dim aChunk As List(Of Point3d) = SegmentList.JoinVectors(allSegments)(0)

                    'Use these vertices to pick up 3d information
                    For iVer = 0 To aChunk.Count - 2
                        Dim newSeg As Segment = New Segment(aChunk(iVer), aChunk(iVer + 1))
                        For iMli = 0 To aPipes.Count - 1
                            oMli = aPipes(iMli).GetObject(OpenMode.ForRead)
                            ' Only vertices 0 and 1 are read, so each pipe is treated as a
                            ' single straight leg with zero bulge. The elevations are the pipe's
                            ' invert (as the 3D pipe of PipeAdd3D sits on it) moved to the chosen
                            ' level of the pipe wall.
                            Dim oPip As NetPipe = ComPipes.PipeGetInfo(oMli)
                            Dim dLvl As Double = 0.0
                            ' Worked offsets for PipSiz 12 and PipThk 1: Bottom gives -1, Center
                            ' 11, Obvert 22, Top 23 and Invert 0, added to both end elevations.
                            Select Case sPri
                                Case "B" : dLvl = -oPip.PipThk
                                Case "C" : dLvl = oPip.PipSiz - oPip.PipThk
                                Case "O" : dLvl = 2 * (oPip.PipSiz - oPip.PipThk)
                                Case "T" : dLvl = 2 * oPip.PipSiz - oPip.PipThk
                            End Select
                            Beg3d = SupExtPoint2d.To3D(oPip.BegPnt, oPip.BegElv + dLvl)
                            End3d = SupExtPoint2d.To3D(oPip.EndPnt, oPip.EndElv + dLvl)
                            Dim mlnSeg As Segment = New Segment(Beg3d, End3d, 0.0)
                            ' Compare2d gives 1 when the pipe runs the same way as the leg in plan
                            ' and -1 when it runs the opposite way; a reversed pipe is flipped so
                            ' its begin elevation lands at the leg's start, and any other result
                            ' leaves this pipe unmatched for this leg.
                            Dim segPos As Integer = newSeg.Compare2d(mlnSeg)
                            If segPos = -1 Then
                                mlnSeg = mlnSeg.Reversed
                                segPos = 1
                            End If

                            If segPos = 1 Then
                                'Add first vertex if necessary
                                If aVer.Count = 0 Then
                                    aVer.Add(
                                        New Vertex3d(mlnSeg.BegPnt, mlnSeg.BulFac))
                                End If

                                'Check for same station start
                                If Not mlnSeg.BegPnt.Z.Equals(aVer(aVer.Count - 1).Point.Z) Then
                                    aVer.Add(
                                        New Vertex3d(SupExtPoint3d.Nudged(mlnSeg.BegPnt, 0.0001), 0))
                                End If

                                'Add end vertex
                                aVer.Add(
                                    New Vertex3d(mlnSeg.EndPnt, mlnSeg.BulFac))
                                ' Only the first matching pipe is used for a leg; a second pipe
                                ' lying over the same leg is ignored.
                                Exit For
                            End If
                        Next
                    Next

                    'Draw the connected feature line
                    If aVer.Count > 1 Then SupExtBlockRec.Add3dPolyline(ActSpc, Vertex3dList.Points(aVer))
                    ' Commit keeps the polyline; when fewer than two vertices were matched nothing
                    ' was drawn, and the commit changes nothing.
                    acTrGen.Commit()
                End Using
            End If
        Else
            EchoString(ActEdt, "DS> Insufficient number of pipes selected !!!", True)
        End If
    End Sub
    ''' <summary>
    ''' Builds 3D bodies for each selected structure and pipe, in solids or thickness mode, and can
    ''' first delete the 3D geometry earlier runs made for the same objects.
    ''' </summary>
    Public Sub Draw3DGeom()
        SetCommandHelp(ActEdt, "")

        '-------------------------------------------------------------------------------
        'There are two modes that Draw3d works in largely due to orientation of geometry
        '-------------------------------------------------------------------------------
        'Mode 1 - Draws cut slices of 3d geometry as solids 
        '         - Metric/cut/fill should equal 0
        '         - Rectangular structures will overlap each other
        '-------------------------------------------------------------------------------
        'Mode 2 - Draws cut slices of 3d geometry with thickness
        '         - Metric/cut/fill by height
        '         - Rectangular structures will not overlap each other
        '-------------------------------------------------------------------------------
        Dim RegKey As String = "PipDrwSol"

        'Select line segments to process
        'Create data selection filter
        Dim oFlr As SelectionFilter
        Dim aTyp As New List(Of TypedValue)

        'Select all structures and pipes
        aTyp.Add(New TypedValue(DxfCode.Start, "INSERT,MLINE"))

        ' DXF group 1001 filters on the registered application name, so only inserts and mlines
        ' carrying DSMW_UPDATE extended data can be picked.
        aTyp.Add(New TypedValue(1001, "DSMW_UPDATE"))
        oFlr = New SelectionFilter(aTyp.ToArray)

        'Step #3 - Establish pipe object(s)
        Dim oSel As PromptSelectionResult = ActEdt.GetSelection(oFlr)

        Dim oPro As PromptResult
        If oSel.Status = PromptStatus.OK Then

            'Get provisional draw method
            Dim K As PromptKeywordOptions = New PromptKeywordOptions(vbCrLf & "DS> Draw Method:")
            K.Keywords.Add("Solids")
            K.Keywords.Add("Thickness")
            K.Keywords.Default =
                    RegGetValue("MapWorks", RegKey, "DrwOpt",
                    "Solids")
            oPro = ActEdt.GetKeywords(K)

            If oPro.Status = PromptStatus.OK Then
                Dim iMod As Draw3dMode
                ' Any answer other than Solids selects thickness mode.
                iMod = IIf(oPro.StringResult = "Solids", Draw3dMode.UseSol, Draw3dMode.UseThk)

                Dim L As PromptKeywordOptions =
                    New PromptKeywordOptions(vbCrLf & "DS> Delete Existing:")
                L.Keywords.Add("Yes")
                L.Keywords.Add("No")
                L.Keywords.Default =
                    RegGetValue("MapWorks", RegKey, "DelOpt",
                    "Yes")
                Dim oDel As PromptResult = ActEdt.GetKeywords(L)

                ' Both choices are saved only after both prompts succeed, so a cancel at either
                ' one keeps the previous defaults.
                If oDel.Status = PromptStatus.OK Then
                    RegPutValue("MapWorks", RegKey, "DrwOpt", oPro.StringResult)
                    RegPutValue("MapWorks", RegKey, "DelOpt", oDel.StringResult)

                    Dim aSol As New List(Of ObjectId)

                    Using acTrGen As Transaction =
                    ActDbs.TransactionManager.StartTransaction

                        'Step #1: Verify existing of 3d geometry
                        If oDel.StringResult = "Yes" Then ComPipes.Remove3D(New List(Of ObjectId)(oSel.Value.GetObjectIds))

                        ' Old geometry is removed for the whole selection before any new body is
                        ' added.
                        Dim oRbs As ObjectId
                        For Each oRbs In oSel.Value.GetObjectIds
                            Dim oEnt As Entity = oRbs.GetObject(OpenMode.ForRead)

                            ' Block references are handled as structures and mlines as pipes; the
                            ' selection filter admits nothing else.
                            If TypeOf (oEnt) Is BlockReference Then
                                Dim oStr As BlockReference = oEnt
                                Dim aStr As NetStructure = ComPipes.StructureGetInfo(oStr)
                                Dim oBtr As ObjectId = ComPipes.StructureAdd3D(aStr, iMod)
                                aSol.Add(oBtr)

                            ElseIf TypeOf (oEnt) Is Mline Then
                                Dim oPip As Mline = oEnt
                                Dim aPip As NetPipe = ComPipes.PipeGetInfo(oPip)
                                Dim oBtr As ObjectId = ComPipes.PipeAdd3D(aPip, iMod)
                                aSol.Add(oBtr)
                            End If
                        Next
                        ' The removals and the new bodies are committed together; an exception
                        ' before this line leaves the transaction uncommitted, and all of them are
                        ' discarded.
                        acTrGen.Commit()
                    End Using
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets either a new size or a new slope on every selected pipe, changing only the mline scale
    ''' or the stored elevations.
    ''' </summary>
    Public Sub SegmentProps()
        SetCommandHelp(ActEdt, "")

        'Cycle through selection set of pipes
        Dim aRem As List(Of ObjectId) = ComPipes.PipesSelect(ActEdt)

        ' Unlike Connect, a single pipe is enough here.
        If aRem.Count > 0 Then
            ActEdt.WriteMessage(vbLf & "DS> Total of [" & aRem.Count.ToString & "] pipes found.")

            'Collect option
            Dim K As PromptKeywordOptions = New PromptKeywordOptions(vbCrLf & "DS> Option:")
            K.Keywords.Add("Diameter")
            K.Keywords.Add("Slope")
            K.Keywords.Default =
                    RegGetValue("MapWorks", "PipSegPrp", "PriOpt",
                    "Diameter")
            Dim PriOpt As PromptResult = ActEdt.GetKeywords(K)

            If PriOpt.Status = PromptStatus.OK Then
                RegPutValue("MapWorks", "PipSegPrp", "PriOpt", PriOpt.StringResult)

                Using acTrGen As Transaction = ActDbs.TransactionManager.StartTransaction

                    'Proceed if diameter
                    Dim sOpt As String = PriOpt.StringResult.ToUpper
                    Select Case sOpt
                        Case "DIAMETER"

                            'Collect diameter value
                            Dim K2 As PromptDoubleOptions =
                                New PromptDoubleOptions(vbCrLf & "DS> New Diameter:")
                            ' 12.0 is offered only when the registry holds no earlier value.
                            K2.DefaultValue =
                                RegGetValue("MapWorks", "PipSegPrp", "NewDia", 12.0)
                            Dim NewDia As PromptDoubleResult = ActEdt.GetDouble(K2)

                            'If successful, process
                            If NewDia.Status = PromptStatus.OK Then
                                ' If the diameter prompt is cancelled, no pipe changes, but the
                                ' transaction is still committed below.
                                For Each oRem As ObjectId In aRem
                                    RegPutValue("MapWorks", "PipSegPrp", "NewDia", NewDia.Value)
                                    ' The pipe size is kept as the mline scale (PipeAdd2D).
                                    Dim oMli As Mline = oRem.GetObject(OpenMode.ForWrite)
                                    oMli.Scale = NewDia.Value
                                Next
                            End If
                        Case "SLOPE"

                            'Collect slope value
                            Dim K2 As PromptDoubleOptions =
                                New PromptDoubleOptions(vbCrLf & "DS> New Slope:")
                            K2.DefaultValue =
                                RegGetValue("MapWorks", "PipSegPrp", "NewSlp", 1.0)
                            Dim NewSlp As PromptDoubleResult = ActEdt.GetDouble(K2)

                            If NewSlp.Status = PromptStatus.OK Then
                                'Level elevation - primary option
                                Dim L As PromptKeywordOptions = New PromptKeywordOptions(vbCrLf & "DS> Option:")
                                L.Keywords.Add("Begin")
                                L.Keywords.Add("End")
                                L.Keywords.Default =
                                    RegGetValue("MapWorks", "PipSegPrp", "SlpFix",
                                    "Begin")
                                Dim SlpFix As PromptResult = ActEdt.GetKeywords(L)

                                'If successful, process
                                If SlpFix.Status = PromptStatus.OK Then
                                    RegPutValue("MapWorks", "PipSegPrp", "NewSlp", NewSlp.Value)
                                    RegPutValue("MapWorks", "PipSegPrp", "SlpFix", SlpFix.StringResult)
                                    ' The slope is entered as a percent, so 1.0 becomes a rise of
                                    ' 0.01 per unit of plan length.
                                    Dim dSlp As Double = GenDouble.DivideBy(NewSlp.Value, 100)

                                    For Each oRem As ObjectId In aRem
                                        ' The fixed end keeps its elevation and the other end
                                        ' moves to the slope (rise over plan length).
                                        Dim oMli As Mline = oRem.GetObject(OpenMode.ForWrite)
                                        Dim oPip As NetPipe = ComPipes.PipeGetInfo(oMli)
                                        ' Plan length only. For a 50-unit pipe at 1.0 percent the
                                        ' rise is 0.5: with Begin fixed at 100.0 the end becomes
                                        ' 100.5, and with End fixed at 100.0 the begin becomes
                                        ' 99.5. A positive slope always puts the end above the
                                        ' begin.
                                        Dim dLen As Double = oPip.BegPnt.GetDistanceTo(oPip.EndPnt)
                                        ' Only the elevation entry set below changes; every other
                                        ' entry read here is written back as it was.
                                        Dim ExtDat As Dictionary(Of String, String) = SupExtEntity.GetExtended(oMli, "DSMW_XDATA")
                                        If SlpFix.StringResult = "Begin" Then
                                            ExtDat("ENDELV") = (oPip.BegElv + dSlp * dLen).ToString
                                        Else
                                            ExtDat("BEGELV") = (oPip.EndElv - dSlp * dLen).ToString
                                        End If
                                        ' The mline vertices are not moved; only the stored
                                        ' elevation is rewritten.
                                        SupExtEntity.SetExtended(oMli, ExtDat, "DSMW_XDATA")
                                    Next
                                End If
                            End If
                    End Select

                    acTrGen.Commit()
                End Using
            End If

        End If
    End Sub
End Module

''' <summary>
''' Structure commands.
''' </summary>
Public Module StrCmdUtils
    ''' <summary>
    ''' Names the selected structures as a prefix plus a running number, either in pick order or
    ''' ordered along a chosen curve, and writes each name both to the NAME attribute and to the
    ''' extended data.
    ''' </summary>
    Public Sub Rename()
        SetCommandHelp(ActEdt, "")

        'Cycle through selection set of structures (immediate, forget local)
        Dim aStr As List(Of ObjectId) = ComPipes.StructuresSelect(ActEdt)

        ' At least two structures are required; otherwise only the message at the end is shown.
        If aStr.Count > 1 Then
            ActEdt.WriteMessage(vbLf & "DS> Total of [" & aStr.Count.ToString & "] structures selected.")

            'Rename method
            Dim K As PromptKeywordOptions = New PromptKeywordOptions(vbCrLf & "DS> Rename Method: ")
            K.Keywords.Add("Picked")
            K.Keywords.Add("Station")
            K.Keywords.Default =
                        RegGetValue("MapWorks", "PipStrRen", "UseMth", "Station")
            Dim UseMth As PromptResult = ActEdt.GetKeywords(K)

            If UseMth.Status = PromptStatus.OK Then
                RegPutValue("MapWorks", "PipStrRen", "UseMth", UseMth.StringResult)

                'Station orders the structures along a picked line, Picked keeps the pick order
                Dim oAli As ObjectId = ObjectId.Null
                If UseMth.StringResult = "Station" Then
                    Dim E As New PromptEntityOptions(vbCrLf & "DS> Select Alignment: ")
                    E.SetRejectMessage(vbLf & "DS> Selection Error !")
                    ' Any curve type can serve as the alignment; other picks get the reject
                    ' message.
                    E.AddAllowedClass(GetType(Curve), False)
                    Dim oEnt As PromptEntityResult = ActEdt.GetEntity(E)
                    ' A cancel at this or any later prompt leaves the command before anything is
                    ' saved or renamed.
                    If oEnt.Status <> PromptStatus.OK Then Exit Sub
                    oAli = oEnt.ObjectId
                End If

                'Names are the prefix and a number counting up from the start
                Dim P As New PromptStringOptions(vbCrLf & "DS> Prefix: ")
                P.DefaultValue = RegGetValue("MapWorks", "PipStrRen", "StrPre", "MH")
                Dim StrPre As PromptResult = ActEdt.GetString(P)
                If StrPre.Status <> PromptStatus.OK Then Exit Sub
                Dim N As New PromptIntegerOptions(vbCrLf & "DS> Starting Number: ")
                N.DefaultValue = RegGetValue("MapWorks", "PipStrRen", "StrBeg", 1)
                Dim StrBeg As PromptIntegerResult = ActEdt.GetInteger(N)
                If StrBeg.Status <> PromptStatus.OK Then Exit Sub
                RegPutValue("MapWorks", "PipStrRen", "StrPre", StrPre.StringResult)
                ' Prefix and starting number are saved only after every prompt has succeeded.
                RegPutValue("MapWorks", "PipStrRen", "StrBeg", StrBeg.Value)

                Using acTrGen As Transaction = ActDbs.TransactionManager.StartTransaction
                    If Not oAli.IsNull Then
                        Dim oCrv As Curve = oAli.GetObject(OpenMode.ForRead)
                        ' Each structure is ranked by the distance along the curve to the point on
                        ' it closest to the insertion point, without extending the curve, so
                        ' structures past an end share that end's distance. OrderBy is stable, so
                        ' ties keep the pick order.
                        aStr = aStr.OrderBy(Function(o) oCrv.GetDistAtPoint(oCrv.GetClosestPointTo(CType(o.GetObject(OpenMode.ForRead), BlockReference).Position, False))).ToList
                    End If
                    ' Example: prefix MH and start 5 give MH5, MH6 and MH7 for three structures,
                    ' in the order above.
                    Dim iNum As Integer = StrBeg.Value
                    For Each oStr As ObjectId In aStr
                        Dim oBlk As BlockReference = oStr.GetObject(OpenMode.ForWrite)
                        Dim sNam As String = StrPre.StringResult & iNum.ToString
                        ' The attribute and the extended data get the same name, so the shown
                        ' label and the stored NAME agree.
                        SupExtBlockRef.SetAttributes(oBlk, New Dictionary(Of String, String) From {{"NAME", sNam}})
                        Dim ExtDat As Dictionary(Of String, String) = SupExtEntity.GetExtended(oBlk, "DSMW_XDATA")
                        ExtDat("NAME") = sNam
                        SupExtEntity.SetExtended(oBlk, ExtDat, "DSMW_XDATA")
                        iNum += 1
                    Next
                    ' The new names are kept only by this commit.
                    acTrGen.Commit()
                End Using
            End If
        Else
            EchoString(ActEdt, "DS> Insufficient number of structures selected !!!", True)
        End If

    End Sub
End Module
