' Turns a selection of closed outlines into a SWMM input file. MakeInput asks for a filtered
' selection, then reads each object inside one transaction. For each object it records a name, an
' area, a vertex list and the first attached data table, all keyed by name. It then asks for an
' output path and writes fixed option sections, followed by one row per subcatchment for each
' section, in sorted name order. Only objects whose class name is AcDbPolyline supply areas and
' polygon points; any selected type can supply parameters. FormatPoint splits a parenthesised,
' comma-separated coordinate string into one formatted number per line.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Forms
Imports DotNetSupp

Module EpaSwmmCmdUtils

    ''' <summary>
    ''' Runs the whole command and returns nothing. Its only results are the editor messages and the
    ''' written file. Cancelling either the selection or the save dialog ends the command without
    ''' writing anything.
    ''' </summary>
    Public Sub MakeInput()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim _Cmd As String = "EpaSwmMak"

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Polygon Objects ...", True)
        '   Initialize The Filter List For The Selection
        Dim _TypVal As New List(Of TypedValue)
        ' DxfCode.Start filters on the DXF entity type name, and the comma-separated list matches
        ' any of the three names, so no other entity can enter the selection.
        _TypVal.Add(New TypedValue(DxfCode.Start, "AECC_CATCHMENT,AECC_FEATURE_LINE,LWPOLYLINE"))

        Dim _Fltr As New SelectionFilter(_TypVal.ToArray)
        Dim _AcSelRet As PromptSelectionResult
        _AcSelRet = SupExtEditor.ActEdt.GetSelection(_Fltr)
        ' A cancelled selection leaves Value as Nothing, so the command ends with no further
        ' message.
        If _AcSelRet.Value IsNot Nothing Then
            Dim _Objects As New List(Of ObjectId)(_AcSelRet.Value.GetObjectIds)
            Dim _ObjectNames As New List(Of String)
            ' All three dictionaries compare keys ignoring case, so names that differ only in case
            ' share one entry, matching the upper-casing of names below.
            Dim _Areas As New Dictionary(Of String, Double)(StringComparer.CurrentCultureIgnoreCase)
            Dim _Points As New Dictionary(Of String, List(Of Point3d))(StringComparer.CurrentCultureIgnoreCase)
            Dim _Parms As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.CurrentCultureIgnoreCase)

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating (" & _Objects.Count & ") Objects ... ", False)
            ' Lets the progress message reach the screen before the possibly long loop starts.
            GenSystem.DoEvents()

            Using _CurTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim _CurMsp As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                Dim _Name As String
                For Each _CurObjId As ObjectId In _Objects
                    ' The default name is the entity handle in hexadecimal. For example, a handle
                    ' value of 675 becomes "2A3". An attached table with a Name entry replaces it
                    ' below.
                    _Name = _CurObjId.Handle.Value.ToString("X").ToUpper
                    Select Case _CurObjId.ObjectClass.Name
                        Case "AcDbPolyline"
                            Dim _CurObj As Polyline = _CurObjId.GetObject(OpenMode.ForRead)
                            ' Searches the attached tables in order, and the first table holding a
                            ' "Name" entry decides the name. Exit For stops the search so later
                            ' tables cannot override it.
                            For Each _Typ As String In EntityData.TableList(_CurObj.ObjectId)
                              Dim _Data As Dictionary(Of String, String) = EntityData.GetDataDict(_CurObj.ObjectId, _Typ)
                              If _Data.ContainsKey("Name") Then
                                _Name = _Data.Item("Name").ToUpper
                                Exit For
                              End If
                            Next
                            ' When two polylines resolve to the same name, the first one met keeps
                            ' its area and points, and later ones are skipped without a message.
                            If _ObjectNames.Contains(_Name) = False Then
                              _ObjectNames.Add(_Name)
                              _Areas.Add(_Name, _CurObj.Area)
                              ' The vertex list kept here is written row by row in the [Polygons]
                              ' section at the end.
                              _Points.Add(_Name, SupExtEntity.Points(_CurObj, 0.0))
                            End If
                    End Select

                    ' Runs for every selected object, whatever its class. A non-polyline that
                    ' resolves to the same name first can therefore supply that subcatchment's
                    ' parameters. Only the first table, Tables(0), is read, and it need not be the
                    ' table that supplied the Name.
                    Dim _Tables As List(Of String) = EntityData.TableList(_CurObjId)
                    If _Tables.Count > 0 AndAlso _Parms.ContainsKey(_Name) = False Then
                        _Parms.Add(_Name, EntityData.GetDataDict(_CurObjId, _Tables(0)))
                    End If
                Next
                ' Commit ends the transaction. Nothing is written to the drawing in the loop, so
                ' it only closes the reads.
                _CurTrx.Commit()
            End Using

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating (" & _Objects.Count & ") Objects ... Done.", True)
            GenSystem.DoEvents()

            ' _ObjectNames is filled only by polylines. A selection of only catchments or feature
            ' lines therefore reaches the "No Qualifying Items" message.
            If _ObjectNames.Count > 0 Then
                ' Every section below walks this one sorted list, so each subcatchment's rows
                ' appear in the same order in every section.
                _ObjectNames.Sort()
                Using _SaveDlg As New SaveFileDialog
                    _SaveDlg.Filter = "SWMM Input Files (*.inp)|*.inp"
                    _SaveDlg.Title = "Specify Output File"
                    If _SaveDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' Now is captured once, so all six start, report and end date/time options
                        ' carry the identical moment.
                        Dim _Now As Date = Now
                        Dim _Output As String = _SaveDlg.FileName
                        ' Passing False overwrites any existing file rather than appending to it.
                        ' Encoding.Default is the system's ANSI code page.
                        Using _Writer As New IO.StreamWriter(_Output, False, System.Text.Encoding.Default)
                            _Writer.WriteLine("[TITLE]")
                            _Writer.WriteLine(";;Project Title/Notes")
                            _Writer.WriteLine("")
                            _Writer.WriteLine("[OPTIONS]")
                            ' Each option label is padded with GenStrings.LeftSet to a
                            ' 20-character field and followed by a tab, which keeps the values in
                            ' one column.
                            _Writer.WriteLine(GenStrings.LeftSet(";;Option", 20, " ") & vbTab & "Value")
                            _Writer.WriteLine(GenStrings.LeftSet("FLOW_UNITS", 20, " ") & vbTab & "CFS")
                            _Writer.WriteLine(GenStrings.LeftSet("INFILTRATION", 20, " ") & vbTab & "HORTON")
                            _Writer.WriteLine(GenStrings.LeftSet("FLOW_ROUTING", 20, " ") & vbTab & "DYNWAVE")
                            _Writer.WriteLine(GenStrings.LeftSet("LINK_OFFSETS", 20, " ") & vbTab & "DEPTH")
                            _Writer.WriteLine(GenStrings.LeftSet("MIN_SLOPE", 20, " ") & vbTab & "0")
                            _Writer.WriteLine(GenStrings.LeftSet("ALLOW_PONDING", 20, " ") & vbTab & "NO")
                            _Writer.WriteLine(GenStrings.LeftSet("SKIP_STEADY_STATE", 20, " ") & vbTab & "NO")
                            _Writer.WriteLine("")
                            ' In .NET custom formats, "/" is replaced by the current culture's
                            ' date separator and ":" by its time separator, so the written text
                            ' follows the machine's regional settings.
                            _Writer.WriteLine(GenStrings.LeftSet("START_DATE", 20, " ") & vbTab & _Now.ToString("MM/dd/yyyy"))
                            _Writer.WriteLine(GenStrings.LeftSet("START_TIME", 20, " ") & vbTab & _Now.ToString("HH:mm:ss"))
                            _Writer.WriteLine(GenStrings.LeftSet("REPORT_START_DATE", 20, " ") & vbTab & _Now.ToString("MM/dd/yyyy"))
                            _Writer.WriteLine(GenStrings.LeftSet("REPORT_START_TIME", 20, " ") & vbTab & _Now.ToString("HH:mm:ss"))
                            _Writer.WriteLine(GenStrings.LeftSet("END_DATE", 20, " ") & vbTab & _Now.ToString("MM/dd/yyyy"))
                            _Writer.WriteLine(GenStrings.LeftSet("END_TIME", 20, " ") & vbTab & _Now.ToString("HH:mm:ss"))
                            _Writer.WriteLine(GenStrings.LeftSet("SWEEP_START", 20, " ") & vbTab & "1/1")
                            _Writer.WriteLine(GenStrings.LeftSet("SWEEP_END", 20, " ") & vbTab & "12/31")
                            _Writer.WriteLine(GenStrings.LeftSet("DRY_DAYS", 20, " ") & vbTab & "0")
                            _Writer.WriteLine(GenStrings.LeftSet("REPORT_STEP", 20, " ") & vbTab & "00:15:00")
                            _Writer.WriteLine(GenStrings.LeftSet("WET_STEP", 20, " ") & vbTab & "00:05:00")
                            _Writer.WriteLine(GenStrings.LeftSet("DRY_STEP", 20, " ") & vbTab & "01:00:00")
                            _Writer.WriteLine(GenStrings.LeftSet("ROUTING_STEP", 20, " ") & vbTab & "0:00:30")
                            _Writer.WriteLine(GenStrings.LeftSet("RULE_STEP", 20, " ") & vbTab & "00:00:00")
                            _Writer.WriteLine("")
                            _Writer.WriteLine(GenStrings.LeftSet("INERTIAL_DAMPING", 20, " ") & vbTab & "PARTIAL")
                            _Writer.WriteLine(GenStrings.LeftSet("NORMAL_FLOW_LIMITED", 20, " ") & vbTab & "BOTH")
                            _Writer.WriteLine(GenStrings.LeftSet("FORCE_MAIN_EQUATION", 20, " ") & vbTab & "H-W")
                            _Writer.WriteLine(GenStrings.LeftSet("VARIABLE_STEP", 20, " ") & vbTab & "0.75")
                            _Writer.WriteLine(GenStrings.LeftSet("LENGTHENING_STEP", 20, " ") & vbTab & "0")
                            _Writer.WriteLine(GenStrings.LeftSet("MIN_SURFAREA", 20, " ") & vbTab & "0")
                            _Writer.WriteLine(GenStrings.LeftSet("MAX_TRIALS", 20, " ") & vbTab & "0")
                            _Writer.WriteLine(GenStrings.LeftSet("HEAD_TOLERANCE", 20, " ") & vbTab & "0")
                            _Writer.WriteLine(GenStrings.LeftSet("SYS_FLOW_TOL", 20, " ") & vbTab & "5")
                            _Writer.WriteLine(GenStrings.LeftSet("LAT_FLOW_TOL", 20, " ") & vbTab & "5")
                            _Writer.WriteLine(GenStrings.LeftSet("MINIMUM_STEP", 20, " ") & vbTab & "0.5")
                            _Writer.WriteLine(GenStrings.LeftSet("THREADS", 20, " ") & vbTab & "1")
                            _Writer.WriteLine("")
                            _Writer.WriteLine("[EVAPORATION]")
                            _Writer.WriteLine(GenStrings.LeftSet(";;Data Source", 16, " ") & vbTab & "Parameters")
                            _Writer.WriteLine(";;--------------" & vbTab & "----------------")
                            _Writer.WriteLine(GenStrings.LeftSet("CONSTANT", 16, " ") & vbTab & "0.0")
                            _Writer.WriteLine(GenStrings.LeftSet("DRY_ONLY", 16, " ") & vbTab & "NO")
                            _Writer.WriteLine("")
                            _Writer.WriteLine("[SUBCATCHMENTS]")
                            _Writer.WriteLine(GenStrings.LeftSet(";;Name", 16, " ") & vbTab & _
                                              GenStrings.LeftSet("Rain Gage", 16, " ") & vbTab & _
                                              GenStrings.LeftSet("Outlet", 16, " ") & vbTab & _
                                              GenStrings.LeftSet("Area", 8, " ") & vbTab & _
                                              GenStrings.LeftSet("%Imperv", 8, " ") & vbTab & _
                                              GenStrings.LeftSet("Width", 8, " ") & vbTab & _
                                              GenStrings.LeftSet("%Slope", 8, " ") & vbTab & _
                                              GenStrings.LeftSet("CurbLen", 8, " ") & vbTab & _
                                              GenStrings.LeftSet("SnowPack", 16, " "))
                            ' The dash runs match the widths of the header fields above: 16 for
                            ' text columns and 8 for numbers.
                            _Writer.WriteLine(";;--------------" & vbTab & "----------------" & vbTab & "----------------" & vbTab & "--------" & vbTab & "--------" & vbTab & "--------" & vbTab & "--------" & vbTab & "--------" & vbTab & "----------------")
                            ' Converts the polyline area from squared drawing units to acres. The
                            ' divisor is 43560 (square feet per acre) by default, or 4046.8594
                            ' (square metres per acre) when the project unit value is 6.
                            Dim _AreaCnv As Double = 1.0
                            Select Case Project.SystemDetails("").UniVal
                                Case 6  '   Metric System
                                    _AreaCnv = 4046.8594
                                Case Else
                                    _AreaCnv = 43560.0
                            End Select


                            For Each _Key As String In _ObjectNames
                                ' Worked example: 87120 square feet divided by 43560 gives
                                ' "2.000". In metric, 10117.15 divided by 4046.8594 gives "2.500".
                                ' The three-decimal format uses the current culture's decimal
                                ' separator.
                                Dim _Acres As Double = GenDouble.DivideBy(_Areas(_Key), _AreaCnv)
                                Dim _AcStr As String = _Acres.ToString("0.000")
                                ' These defaults are written whenever the object has no parameter
                                ' table or the table lacks the matching key: 0 for impervious
                                ' percent, width and slope, and "*" for the outlet.
                                Dim _Imperv As String = "0"
                                Dim _ImpervKey As String = "%Imperv"
                                Dim _OutletStr As String = "*"
                                Dim _OutletKey As String = "Outlet"
                                Dim _SlopeStr As String = "0"
                                Dim _SlopeKey As String = "%Slope"
                                Dim _Width As String = "0"
                                Dim _WidthKey As String = "Width"

                                ' Looks up the parameters by the same resolved name, so parameters
                                ' read from the first table of any object with that name apply
                                ' here.
                                If _Parms.ContainsKey(_Key) Then
                                    Dim _ObjParms As Dictionary(Of String, String) = _Parms.Item(_Key)
                                    ' Table values are copied as text with no conversion or range
                                    ' check, so they appear in the file exactly as stored.
                                    If _ObjParms.ContainsKey(_ImpervKey) Then _Imperv = _ObjParms.Item(_ImpervKey)
                                    If _ObjParms.ContainsKey(_OutletKey) Then _OutletStr = _ObjParms.Item(_OutletKey)
                                    If _ObjParms.ContainsKey(_SlopeKey) Then _SlopeStr = _ObjParms.Item(_SlopeKey)
                                    If _ObjParms.ContainsKey(_WidthKey) Then _Width = _ObjParms.Item(_WidthKey)
                                End If


                                ' The rain gage column is always "*". The curb length is always
                                ' "0", and the snow pack field is left blank by the 16 spaces
                                ' after it.
                                _Writer.Write(GenStrings.LeftSet(_Key, 18, " ") & vbTab)
                                _Writer.Write(GenStrings.LeftSet("*", 18, " ") & vbTab)
                                _Writer.Write(GenStrings.LeftSet(_OutletStr, 16, " ") & vbTab)
                                _Writer.Write(GenStrings.LeftSet(_AcStr, 8, " ") & vbTab)
                                _Writer.Write(GenStrings.LeftSet(_Imperv, 8, " ") & vbTab)
                                _Writer.Write(GenStrings.LeftSet(_Width, 8, " ") & vbTab)
                                _Writer.Write(GenStrings.LeftSet(_SlopeStr, 8, " ") & vbTab)
                                _Writer.Write(GenStrings.LeftSet("0", 12, " ") & vbTab)
                                _Writer.Write(StrDup(16, " "))
                                _Writer.WriteLine()
                            Next
                            _Writer.WriteLine("")
                            ' Each [SUBAREAS] row uses the same fixed values for every
                            ' subcatchment, under the header labels: N-Imperv 0.016, N-Perv 0.025,
                            ' S-Imperv 0.1, S-Perv 0.3, PctZero 1 and RouteTo OUTLET.
                            _Writer.WriteLine("[SUBAREAS]")
                            _Writer.WriteLine(GenStrings.LeftSet(";;Subcatchment", 16, " ") & vbTab & _
                                              GenStrings.LeftSet("N-Imperv", 10, " ") & vbTab & _
                                              GenStrings.LeftSet("N-Perv", 10, " ") & vbTab & _
                                              GenStrings.LeftSet("S-Imperv", 10, " ") & vbTab & _
                                              GenStrings.LeftSet("S-Perv", 10, " ") & vbTab & _
                                              GenStrings.LeftSet("PctZero", 10, " ") & vbTab & _
                                              GenStrings.LeftSet("RouteTo", 10, " ") & vbTab & _
                                              "PctRouted", 10)
                            _Writer.WriteLine(";;--------------" & vbTab & "----------" & vbTab & "----------" & vbTab & "----------" & vbTab & "----------" & vbTab & "----------" & vbTab & "----------" & vbTab & "----------")
                            For Each _Key As String In _ObjectNames
                                _Writer.Write(GenStrings.LeftSet(_Key, 16, " ") & vbTab)
                                _Writer.Write(GenStrings.LeftSet("0.016", 10, " ") & vbTab)
                                _Writer.Write(GenStrings.LeftSet("0.025", 10, " ") & vbTab)
                                _Writer.Write(GenStrings.LeftSet("0.1", 10, " ") & vbTab)
                                _Writer.Write(GenStrings.LeftSet("0.3", 10, " ") & vbTab)
                                _Writer.Write(GenStrings.LeftSet("1", 10, " ") & vbTab)
                                _Writer.Write(GenStrings.LeftSet("OUTLET", 10, " ") & vbTab)
                                ' Ten spaces leave the PctRouted field blank.
                                _Writer.Write(StrDup(10, " "))
                                _Writer.WriteLine()
                            Next
                            _Writer.WriteLine("")
                            ' Every subcatchment gets the same five infiltration values, written
                            ' under the HORTON infiltration option set in [OPTIONS].
                            _Writer.WriteLine("[INFILTRATION]")
                            _Writer.WriteLine(GenStrings.LeftSet(";;Subcatchment", 16, " ") & vbTab & _
                                              GenStrings.LeftSet("Param1", 10, " ") & vbTab & _
                                              GenStrings.LeftSet("Param2", 10, " ") & vbTab & _
                                              GenStrings.LeftSet("Param3", 10, " ") & vbTab & _
                                              GenStrings.LeftSet("Param4", 10, " ") & vbTab & _
                                              GenStrings.LeftSet("Param5", 10, " "))
                            _Writer.WriteLine(";;--------------" & vbTab & "----------" & vbTab & "----------" & vbTab & "----------" & vbTab & "----------" & vbTab & "----------")
                            For Each _Key As String In _ObjectNames
                                _Writer.Write(GenStrings.LeftSet(_Key, 16, " ") & vbTab)
                                _Writer.Write(GenStrings.LeftSet("0.51", 10, " ") & vbTab)
                                _Writer.Write(GenStrings.LeftSet("0.50", 10, " ") & vbTab)
                                _Writer.Write(GenStrings.LeftSet("0.0018", 10, " ") & vbTab)
                                _Writer.Write(GenStrings.LeftSet("7", 10, " ") & vbTab)
                                ' The last value is written without a trailing tab, so the row
                                ' ends at the fifth parameter.
                                _Writer.Write(GenStrings.LeftSet("0", 10, " "))
                                _Writer.WriteLine()
                            Next
                            _Writer.WriteLine("")
                            _Writer.WriteLine("[REPORT]")
                            _Writer.WriteLine(";;Reporting Options")
                            ' Reports results for all subcatchments, nodes and links.
                            _Writer.WriteLine("SUBCATCHMENTS" & vbTab & "ALL")
                            _Writer.WriteLine("NODES" & vbTab & "ALL")
                            _Writer.WriteLine("LINKS" & vbTab & "ALL")
                            _Writer.WriteLine("")
                            _Writer.WriteLine("[TAGS]")
                            _Writer.WriteLine("")
                            _Writer.WriteLine("[MAP]")
                            ' The map extent is always 0 to 10000 on both axes, whatever the
                            ' coordinates of the polygons written below.
                            _Writer.WriteLine("DIMENSIONS" & vbTab & "0.000" & vbTab & "0.000" & vbTab & "10000.000" & vbTab & "10000.000")
                            _Writer.WriteLine("Units" & vbTab & "None")
                            _Writer.WriteLine("")
                            _Writer.WriteLine("[COORDINATES]")
                            ' Only headers are written for [COORDINATES] and [VERTICES], because
                            ' the command produces no nodes or links to list there.
                            _Writer.WriteLine(GenStrings.LeftSet(";;Node", 16, " ") & vbTab & _
                                              GenStrings.LeftSet("X-Coord", 18, " ") & vbTab & _
                                              GenStrings.LeftSet("Y-Coord", 18, " "))
                            _Writer.WriteLine(";;--------------" & vbTab & "------------------" & vbTab & "------------------")
                            _Writer.WriteLine("")
                            _Writer.WriteLine("[VERTICES]")
                            _Writer.WriteLine(GenStrings.LeftSet(";;Link", 16, " ") & vbTab & _
                                              GenStrings.LeftSet("X-Coord", 18, " ") & vbTab & _
                                              GenStrings.LeftSet("Y-Coord", 18, " "))
                            _Writer.WriteLine(";;--------------" & vbTab & "------------------" & vbTab & "------------------")
                            _Writer.WriteLine("")
                            _Writer.WriteLine("[Polygons]")
                            _Writer.WriteLine(GenStrings.LeftSet(";;Subcatchment", 16, " ") & vbTab & _
                                              GenStrings.LeftSet("X-Coord", 18, " ") & vbTab & _
                                              GenStrings.LeftSet("Y-Coord", 18, " "))
                            _Writer.WriteLine(";;--------------" & vbTab & "------------------" & vbTab & "------------------")
                            ' Each vertex of each polygon becomes its own row, repeating the
                            ' subcatchment name. For example, a vertex at (1234.5678, 98.7) is
                            ' written as "1234.568" and "98.700". Z is dropped.
                            For Each _Key As String In _ObjectNames
                                Dim _Pts As List(Of Point3d) = _Points(_Key)
                                For Each _Pt As Point3d In _Pts
                                    Dim _X As String = _Pt.X.ToString("0.000")
                                    Dim _Y As String = _Pt.Y.ToString("0.000")

                                    _Writer.Write(GenStrings.LeftSet(_Key, 16, " ") & vbTab)
                                    _Writer.Write(GenStrings.LeftSet(_X, 18, " ") & vbTab)
                                    _Writer.Write(GenStrings.LeftSet(_Y, 18, " "))
                                    _Writer.WriteLine()
                                Next
                            Next
                            _Writer.Close()
                        End Using
                    End If
                End Using
            Else
                ' Reached when the selection held no object of class AcDbPolyline, since only
                ' those add names.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Qualifying Items Found !!!", True)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Strips parentheses and single quotes, splits the rest on commas and converts each piece to a
    ''' number. Each number is formatted with the pattern GenFormat.FormatStr builds from NumDec,
    ''' and the results are joined with CRLF. For example, "(1.5,2.25)" gives two lines, one per
    ''' coordinate.
    ''' </summary>
    Private Function FormatPoint(ByVal OrgStr As String, ByVal NumDec As Integer) As String
        Dim _DefFmt As String = GenFormat.FormatStr(NumDec, False)

        OrgStr = OrgStr.Replace("(", "").Replace(")", "")
        OrgStr = OrgStr.Replace("'", "")
        ' A comma inside a number, such as a comma decimal separator, would be treated as a split
        ' point like any other comma.
        Dim _Arr As New List(Of String)(OrgStr.Split(","c))
        Dim _Rtn As String = ""
        For Each _Itm As String In _Arr
            ' GenStrings.IsValid on the text built so far decides whether to add CRLF, so no line
            ' break is placed before the first value.
            _Rtn = _Rtn & IIf(GenStrings.IsValid(_Rtn), vbCrLf, "") & GenStrings.ToDouble(_Itm).ToString(_DefFmt)
        Next
        Return _Rtn
    End Function

End Module
