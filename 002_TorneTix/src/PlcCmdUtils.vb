' Provides two AutoCAD editor commands that work on contour lightweight polylines. ContourGroup
' asks for one keyword and saves it as the next default. It then creates, highlights, lists,
' reports on, zooms to or erases a named group whose dictionary key is "DSCG_" plus the name the
' user typed. SetElevations loops on a prompt that lets the user change direction, interval and
' layers. Once two points and a starting elevation are given, it steps elevations across the
' polylines crossed by that fence. Both commands keep their settings under the "MapWorks" registry
' key and open their transaction only after the user has answered the prompts.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows.Forms

Public Module PlcCmdUtils

    ''' <summary>
    ''' Dispatches on a single keyword. Each branch except List asks for a group name and prefixes
    ''' it with "DSCG_", so only groups made here are reachable.
    ''' </summary>
    Public Sub ContourGroup()
        '
        '  Point Cloud "Contour Groups" Command
        '
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        ' Registry subkey shared by the read of the default option and the write of the chosen
        ' option.
        Dim PlcKey As String = "PlcGrpCmd"  'Plc Group command
        Dim pStrOpt As PromptStringOptions
        Dim pStrRes As PromptResult
        Dim pPntOpt As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Option")
        pPntOpt.Keywords.Add("Add")
        pPntOpt.Keywords.Add("Highlight")
        pPntOpt.Keywords.Add("List")
        pPntOpt.Keywords.Add("Report")
        pPntOpt.Keywords.Add("Ungroup")
        pPntOpt.Keywords.Add("Zoom")
        ' Reads the last used option back as the default keyword, falling back to "Add" when
        ' nothing is stored.
        pPntOpt.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("MapWorks", PlcKey, "PriOpt", "Add")
        pPntOpt.AllowNone = True
        Dim pPntRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(pPntOpt)
        ' Only a keyword result does anything; a picked point, a cancel or any other status ends
        ' the command without changes.
        If pPntRes.Status = PromptStatus.Keyword Then
            ' Stored before the branch runs, so the choice becomes the default even if the user
            ' then cancels the group name prompt.
            DotNetSupp.GenRegistry.RegPutValue("MapWorks", PlcKey, "PriOpt", pPntRes.StringResult)
            Select Case pPntRes.StringResult
                Case "Add"
                    pStrOpt = New PromptStringOptions(vbCrLf & "DS> Group Name:")
                    pStrRes = SupExtEditor.ActEdt.GetString(pStrOpt)
                    If pStrRes.Status = PromptStatus.OK Then
                        Dim OpsStat As PromptStatus
                        Dim OpsRes As PromptSelectionResult
                        Dim OpsTyp(0) As TypedValue
                        Dim OpsFlt As SelectionFilter
                        ' The DXF start filter limits the selection to LWPOLYLINE entities. Report
                        ' and Zoom rely on this when they cast each member to Polyline.
                        OpsTyp(0) = New TypedValue(DxfCode.Start, "LWPOLYLINE")
                        OpsFlt = New SelectionFilter(OpsTyp)
                        OpsRes = SupExtEditor.ActEdt.GetSelection(OpsFlt)
                        If OpsRes.Status = PromptStatus.OK Then
                            Dim gNam As String = "DSCG_" & pStrRes.StringResult
                            Using Transact As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                Dim gNamDict As DBDictionary = CType(SupExtDatabase.ActDbs().GroupDictionaryId.GetObject(OpenMode.ForWrite), DBDictionary)
                                ' If a group with this key already exists, nothing is added and no
                                ' message is shown. The transaction still commits.
                                If SupExtGroup.Includes(gNamDict, gNam) = False Then
                                    ' The description records the creation time, and the second
                                    ' argument makes the group selectable.
                                    Using tmpLayGrpObj As Group = New Group("Added: " & Now.ToString, True)
                                        ' The group is put in the dictionary and registered with
                                        ' the transaction before members are appended, so the ids
                                        ' go into a group that is already in the database.
                                        gNamDict.SetAt(gNam, tmpLayGrpObj)
                                        Transact.AddNewlyCreatedDBObject(tmpLayGrpObj, True)
                                        SupExtGroup.AddObjectIds(tmpLayGrpObj, OpsRes.Value.GetObjectIds)
                                    End Using
                                End If
                                Transact.Commit()
                            End Using
                        End If
                    End If
                Case "Highlight"
                    pStrOpt = New PromptStringOptions(vbCrLf & "DS> Group Name:")
                    pStrRes = SupExtEditor.ActEdt.GetString(pStrOpt)
                    If pStrRes.Status = PromptStatus.OK Then
                        Dim gNam As String = "DSCG_" & pStrRes.StringResult
                        Using Transact As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            ' An unknown name is silently ignored; the transaction is still
                            ' committed.
                            If DotNetSupp.GenStrings.Contains(SupExtGroup.GroupList, gNam, True) Then
                                Dim LayGrpObj As Group = SupExtGroup.GroupByName(gNam)
                                ' Highlighting changes only the display and writes nothing to the
                                ' group.
                                LayGrpObj.SetHighlight(True)
                            End If
                            Transact.Commit()
                        End Using
                    End If
                Case "List"
                    Using Transact As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        ' Names come from SupExtGroup.GroupList, so groups made by other tools
                        ' appear here too until the prefix test below removes them.
                        Dim DSCGGrp As List(Of String) = SupExtGroup.GroupList
                        Using DataGrid As DataGridView = New DataGridView
                            DataGrid.Tag = "Contour Groups"
                            DataGrid.AllowUserToAddRows = False
                            DataGrid.RowHeadersVisible = False
                            DataGrid.Columns.Add("COL000", "Name")
                            DataGrid.Columns.Add("COL001", "Count")
                            For Each str As String In DSCGGrp
                                ' Substring(5) strips the five-character "DSCG_" prefix; for
                                ' example "DSCG_Site1" is shown as "Site1".
                                If str.StartsWith("DSCG_") Then
                                    Dim LayGrpObj As Group = SupExtGroup.GroupByName(str)
                                    Dim cntEnts As Integer = LayGrpObj.NumEntities
                                    DataGrid.Rows.Add(str.Substring(5), cntEnts)
                                End If
                            Next
                            ' Sorted on column 0 (name) before display; Report sorts its own grid
                            ' on column 1 (elevation) instead.
                            Call DotNetSupp.GenDataGrid.Sort(DataGrid, 0, "A")
                            Call SupExtDataGrid.PromptOutput(DataGrid)
                        End Using
                        Transact.Commit()
                    End Using
                Case "Report"
                    pStrOpt = New PromptStringOptions(vbCrLf & "DS> Group Name:")
                    pStrRes = SupExtEditor.ActEdt.GetString(pStrOpt)
                    If pStrRes.Status = PromptStatus.OK Then
                        Dim gNam As String = "DSCG_" & pStrRes.StringResult
                        Using Transact As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            If DotNetSupp.GenStrings.Contains(SupExtGroup.GroupList, gNam, True) Then
                                Using DataGrid As DataGridView = New DataGridView
                                    ' The grid tag is the name as typed, without the prefix,
                                    ' whereas List uses a fixed title.
                                    DataGrid.Tag = pStrRes.StringResult
                                    DataGrid.AllowUserToAddRows = False
                                    DataGrid.RowHeadersVisible = False
                                    DataGrid.Columns.Add("COL000", "Handle")
                                    DataGrid.Columns.Add("COL001", "Elevation")
                                    ' Elevations display with two decimals and areas with four,
                                    ' both right aligned.
                                    DataGrid.Columns(1).DefaultCellStyle.Format = "0.00"
                                    DataGrid.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                    DataGrid.Columns.Add("COL002", "Area")
                                    DataGrid.Columns(2).DefaultCellStyle.Format = "0.0000"
                                    DataGrid.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                    Dim LayGrpObj As Group = SupExtGroup.GroupByName(gNam)
                                    Dim ObjIds As List(Of ObjectId) = New List(Of ObjectId)(LayGrpObj.GetAllEntityIds)
                                    For Each ObjId As ObjectId In ObjIds
                                        ' Every member is cast to Polyline, which holds for groups
                                        ' filled through Add because of its LWPOLYLINE filter.
                                        Dim Polyln As Polyline = ObjId.GetObject(OpenMode.ForRead)
                                        ' Each handle is written as hexadecimal, alongside the
                                        ' polyline's elevation and area.
                                        DataGrid.Rows.Add(ObjId.Handle.Value.ToString("X"), Polyln.Elevation, Polyln.Area)
                                    Next
                                    Call DotNetSupp.GenDataGrid.Sort(DataGrid, 1, "D")
                                    Call SupExtDataGrid.PromptOutput(DataGrid)
                                End Using
                            End If
                            Transact.Commit()
                        End Using
                    End If
                Case "Zoom"
                    pStrOpt = New PromptStringOptions(vbCrLf & "DS> Group Name:")
                    pStrRes = SupExtEditor.ActEdt.GetString(pStrOpt)
                    If pStrRes.Status = PromptStatus.OK Then
                        Dim gNam As String = "DSCG_" & pStrRes.StringResult
                        Using Transact As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            If DotNetSupp.GenStrings.Contains(SupExtGroup.GroupList, gNam, True) Then
                                Dim Extents3d As New Extents3d
                                Dim HasExt As Boolean = False
                                Dim LayGrpObj As Group = SupExtGroup.GroupByName(gNam)
                                Dim ObjIds As List(Of ObjectId) = New List(Of ObjectId)(LayGrpObj.GetAllEntityIds)
                                For Each ObjId As ObjectId In ObjIds
                                    Dim LwpLyn As Polyline = ObjId.GetObject(OpenMode.ForRead)
                                    ' The first polyline's extents seed the box and later ones
                                    ' widen it. This keeps the starting value of Extents3d out of
                                    ' the union.
                                    If HasExt Then
                                        Extents3d.AddExtents(LwpLyn.GeometricExtents)
                                    Else
                                        Extents3d = LwpLyn.GeometricExtents
                                        HasExt = True
                                    End If
                                Next
                                ' Guards the empty-group case, where no extents were ever
                                ' assigned.
                                If SupExtExtents3d.IsValid(Extents3d) Then
                                    Call SupExtEditor.ZoomWindow(SupExtEditor.ActEdt, Extents3d.MinPoint, Extents3d.MaxPoint, 0.05F)
                                End If
                            End If
                            Transact.Commit()
                        End Using
                    End If
                Case "Ungroup"
                    pStrOpt = New PromptStringOptions(vbCrLf & "DS> Group Name:")
                    pStrRes = SupExtEditor.ActEdt.GetString(pStrOpt)
                    If pStrRes.Status = PromptStatus.OK Then
                        Dim gNam As String = "DSCG_" & pStrRes.StringResult
                        Using Transact As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            If DotNetSupp.GenStrings.Contains(SupExtGroup.GroupList, gNam, True) Then
                                Dim LayGrpObj As Group = SupExtGroup.GroupByName(gNam)
                                ' Erasing the group object dissolves the group, while its member
                                ' polylines stay in the drawing.
                                LayGrpObj.Erase()
                            End If
                            Transact.Commit()
                        End Using
                    End If
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Repeats a point prompt until the user picks a first point, cancels, or a sub-prompt is
    ''' cancelled. Settings changed through keywords are echoed at the top of each pass.
    ''' </summary>
    Public Sub SetElevations()
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim PlcKey As String = "PlcSetElv"  'Plc SetElv
        Dim PlcDir As String = DotNetSupp.GenRegistry.RegGetValue("MapWorks", PlcKey, "PrcDir", "Up")
        ' The interval defaults to 2.0 when the registry holds no value.
        Dim PlcInt As Double = DotNetSupp.GenRegistry.RegGetValue("MapWorks", PlcKey, "PrcInt", 2.0)
        Dim PlcMaj As String = DotNetSupp.GenRegistry.RegGetValue("MapWorks", PlcKey, "LayMaj", "CONTMAJ")
        Dim PlcMin As String = DotNetSupp.GenRegistry.RegGetValue("MapWorks", PlcKey, "LayMin", "CONTMIN")
        ' Direction and successful Interval or Layers keywords leave IsDone False, so the prompt
        ' repeats with the updated settings.
        Dim IsDone As Boolean = False
        While IsDone = False
            SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("DS> Direction:{0}, Interval:{1}, Major:{2}, Minor:{3}", PlcDir, PlcInt.ToString("0.00"), PlcMaj, PlcMin), True)
            Dim pPntOpt As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Pick 1st Point or")
            pPntOpt.Keywords.Add("Direction")
            pPntOpt.Keywords.Add("Interval")
            pPntOpt.Keywords.Add("Layers")
            Dim PntRes1 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(pPntOpt)
            If PntRes1.Status = PromptStatus.Keyword Then
                Select Case PntRes1.StringResult
                    Case "Direction"
                        ' Toggles between the two values; the stepping code later tests only the
                        ' leading "U".
                        PlcDir = IIf(PlcDir = "Up", "Down", "Up")
                    Case "Interval"
                        Dim pDblOpt As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Contour Interval:")
                        pDblOpt.AllowNone = True
                        pDblOpt.DefaultValue = PlcInt
                        Dim PntRes2 As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pDblOpt)
                        ' Any status other than OK at the interval prompt ends the whole command,
                        ' not just the keyword.
                        If PntRes2.Status = PromptStatus.OK Then
                            PlcInt = PntRes2.Value
                        Else
                            IsDone = True
                        End If
                    Case "Layers"
                        ' Set True first so that a cancel at either layer prompt ends the command;
                        ' it returns to False only when both names are given.
                        IsDone = True
                        Dim pStrOpt As PromptStringOptions = New PromptStringOptions(vbCrLf & "DS> Major Contour Layer:")
                        pStrOpt.DefaultValue = PlcMaj
                        Dim pStrRes As PromptResult = SupExtEditor.ActEdt.GetString(pStrOpt)
                        If pStrRes.Status = PromptStatus.OK Then
                            Dim pStr2Opt As PromptStringOptions = New PromptStringOptions(vbCrLf & "DS> Minor Contour Layer:")
                            pStr2Opt.DefaultValue = PlcMin
                            Dim pStr2Res As PromptResult = SupExtEditor.ActEdt.GetString(pStr2Opt)
                            If pStr2Res.Status = PromptStatus.OK Then
                                ' Both names are assigned only after the second prompt succeeds,
                                ' so a cancel there leaves both layers unchanged.
                                PlcMaj = pStrRes.StringResult
                                PlcMin = pStr2Res.StringResult
                                IsDone = False
                            End If
                        End If
                End Select
            ElseIf PntRes1.Status = PromptStatus.OK Then
                ' After a point is picked the loop always ends, whether or not the later prompts
                ' succeed.
                IsDone = True
                Dim pPnt2Opt As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Pick 2nd Point: ")
                ' The base point draws a rubber band from the first pick so the fence line is
                ' visible.
                pPnt2Opt.UseBasePoint = True
                pPnt2Opt.BasePoint = PntRes1.Value
                Dim PntRes2 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(pPnt2Opt)
                If PntRes2.Status = PromptStatus.OK Then
                    Dim pDblRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(New PromptDoubleOptions(vbCrLf & "DS> First Elevation:"))
                    If pDblRes.Status = PromptStatus.OK Then
                        ' Settings reach the registry only when both points and the first
                        ' elevation were given. Changes made in a cancelled run are lost.
                        Call DotNetSupp.GenRegistry.RegPutValue("MapWorks", PlcKey, "PrcDir", PlcDir)
                        Call DotNetSupp.GenRegistry.RegPutValue("MapWorks", PlcKey, "PrcInt", PlcInt)
                        Call DotNetSupp.GenRegistry.RegPutValue("MapWorks", PlcKey, "LayMaj", PlcMaj)
                        Call DotNetSupp.GenRegistry.RegPutValue("MapWorks", PlcKey, "LayMin", PlcMin)
                        ' A major contour is any elevation that is an exact multiple of five
                        ' intervals; for example, interval 2 gives a major step of 10.
                        Dim ContinMaj As Double = PlcInt * 5
                        Dim ContinVal As Double = pDblRes.Value
                        Dim FncPnts As Dictionary(Of Point3d, ObjectId) = New Dictionary(Of Point3d, ObjectId)
                        Using Transact As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            ' Maps each fence crossing point to the polyline crossed there.
                            ' Elevations are handed out in the dictionary's enumeration order,
                            ' that is, the order in which FencePoints added the entries.
                            FncPnts = SupExtEditor.FencePoints(SupExtEditor.ActEdt, PntRes1.Value, PntRes2.Value, "LWPOLYLINE")
                            If FncPnts.Count > 0 Then
                                For Each KVPr As KeyValuePair(Of Point3d, ObjectId) In FncPnts
                                    Dim tmpPolyln As Polyline = KVPr.Value.GetObject(OpenMode.ForWrite)
                                    With tmpPolyln
                                        ' For example, with start 96, interval 2 and direction Up,
                                        ' the values 96 and 98 go to the minor layer, 100 to the
                                        ' major layer, and 102 to the minor layer again.
                                        .LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, IIf(ContinVal Mod ContinMaj = 0, PlcMaj, PlcMin), -1)
                                        ' Colour index 256 is ByLayer, so each polyline takes the
                                        ' colour of the layer just assigned.
                                        .ColorIndex = 256
                                        ' The current value is written before stepping, so the
                                        ' first polyline gets exactly the entered elevation. Up
                                        ' then adds the interval and Down subtracts it, giving
                                        ' 100, 98, 96 for Down from 100 with interval 2.
                                        .Elevation = ContinVal
                                        If PlcDir.StartsWith("U") Then
                                            ContinVal += PlcInt
                                        Else
                                            ContinVal -= PlcInt
                                        End If
                                    End With
                                Next
                            End If
                            Transact.Commit()
                        End Using
                    End If
                End If
            Else
                ' A cancel, an empty reply or any other non-keyword, non-point status ends the
                ' loop.
                IsDone = True
            End If
        End While
    End Sub

End Module
