Imports System.Globalization
Imports System.IO
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

''' <summary>
''' Command tools for cross sections: section lines (3d polylines tagged DSMW_SECSRC, read with
''' ComSections.GetSectionInfo), sample lines (polylines tagged DSMW_SECSMP whose vertices are the
''' left end, the alignment point and the right end) and section views (blocks named with a "+").
''' </summary>
Public Module SecCmdUtils

    ''' <summary>
    ''' Invariant culture makes every number written to the CSV and SDF files, and every coordinate
    ''' parsed on import, use a period as the decimal sign. A comma decimal would add fields to a
    ''' CSV row and break the "x, y, z" split in HecRasImport.
    ''' </summary>
    Private ReadOnly InvCul As CultureInfo = CultureInfo.InvariantCulture

    ''' <summary>
    ''' Reports each selected section line: series, station, end offsets and elevation range.
    ''' </summary>
    Public Sub PolyProperties()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        ' The selection is filtered on the xdata application name. A cancelled or empty pick gives
        ' an empty list, so the command stops before any transaction is opened.
        Dim SecIds As List(Of ObjectId) = SelectTagged("DSMW_SECSRC", "DS> Select Section Lines ...")
        If SecIds.Count = 0 Then Exit Sub
        Using CurTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            For Each SecOid As ObjectId In SecIds
                ' Every section line is read inside the one transaction, and one line is echoed
                ' for each.
                Dim SecInf As ComSections.SectionInfo = ComSections.GetSectionInfo(CType(CurTrn.GetObject(SecOid, OpenMode.ForRead), Entity), True)
                SupExtEditor.EchoString(SupExtEditor.ActEdt,
                    "DS> Series: " & SecInf.SerNam & "  Station: " & SecInf.StaVal.ToString(MapDefault.AliStaFmt) &
                    "  Offsets: " & SecInf.BegOfs.ToString("0.00") & " to " & SecInf.EndOfs.ToString("0.00") &
                    "  Elevations: " & SecInf.MinElv.ToString("0.00") & " to " & SecInf.MaxElv.ToString("0.00"), True)
            Next
            ' Nothing is changed here. Committing still ends the transaction normally, while
            ' disposing it uncommitted would abort it.
            CurTrn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Gives the selected sample lines new left and right widths, measured from their alignment
    ''' point along their own direction.
    ''' </summary>
    Public Sub SampleExtend()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim SmpIds As List(Of ObjectId) = SelectTagged("DSMW_SECSMP", "DS> Select Sample Lines ...")
        If SmpIds.Count = 0 Then Exit Sub
        ' Both widths are asked before any line is touched, so cancelling either prompt leaves
        ' every sample line as it was. AskWidth only accepts positive values.
        Dim LftWid As Double, RgtWid As Double
        If Not AskWidth("DS> Left Width: ", "LftWid", LftWid) Then Exit Sub
        If Not AskWidth("DS> Right Width: ", "RgtWid", RgtWid) Then Exit Sub
        Using CurTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            For Each SmpOid As ObjectId In SmpIds
                Dim SmpPts As List(Of Point3d) = ComSections.GetSamplePoints(SmpOid, False)
                ' The rebuild needs the left end, the alignment point and the right end, so lines
                ' with fewer than three vertices are skipped.
                If SmpPts.Count < 3 Then Continue For
                Dim CenPnt As Point3d = SmpPts(1)
                ' Each side points from the centre toward its own end. If that end sits on the
                ' centre, the side points away from the other end instead. Example: centre (0,0),
                ' left (0,0), right (10,0) gives a left direction of (-1,0), and a left width of
                ' 20 puts the new left end at (-20,0).
                Dim LftDir As Vector3d = PlanDirection(CenPnt, SmpPts(0), SmpPts(2), True)
                Dim RgtDir As Vector3d = PlanDirection(CenPnt, SmpPts(2), SmpPts(0), True)
                ' When both ends coincide with the centre neither side has a direction, and the
                ' line is left unchanged.
                If LftDir.Length = 0 OrElse RgtDir.Length = 0 Then Continue For
                ' The directions are plan vectors with Z 0, so the new ends take the centre's
                ' elevation. Example: centre (100,50,12), right direction (0.6,0.8,0), width 50
                ' gives the right end (130,90,12).
                Dim NewPts As New List(Of Point3d) From {CenPnt + LftDir * LftWid, CenPnt, CenPnt + RgtDir * RgtWid}
                ComSections.SetSamplePoints(SmpOid, NewPts)
            Next
            CurTrn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Writes the selected sample lines to a comma separated file: series, station, then the left
    ''' end, alignment point and right end coordinates.
    ''' </summary>
    Public Sub SampleExport()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim SmpIds As List(Of ObjectId) = SelectTagged("DSMW_SECSMP", "DS> Select Sample Lines ...")
        If SmpIds.Count = 0 Then Exit Sub
        Dim FilNam As String = AskFile("Comma Separated Values (*.csv)|*.csv", "csv")
        ' AskFile returns "" when its dialog is cancelled.
        If FilNam = "" Then Exit Sub
        Using CurTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' False overwrites any existing file rather than appending to it.
            Using CsvWrt As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
                CsvWrt.WriteLine("Series,Station,LeftX,LeftY,LeftZ,CenterX,CenterY,CenterZ,RightX,RightY,RightZ")
                For Each SmpOid As ObjectId In SmpIds
                    Dim SmpEnt As Entity = CType(CurTrn.GetObject(SmpOid, OpenMode.ForRead), Entity)
                    Dim SmpPts As List(Of Point3d) = ComSections.GetSamplePoints(SmpOid, False)
                    If SmpPts.Count < 3 Then Continue For
                    Dim SerNam As String = "", StaVal As Double = 0.0
                    ' A line without the tag or alignment keeps the series "" and station 0, and
                    ' its row is still written.
                    SampleTag(SmpEnt, SmpPts(1), SerNam, StaVal)
                    Dim RowVal As New List(Of String) From {SerNam, StaVal.ToString("0.000", InvCul)}
                    ' The points go out as left end, centre, right end, matching the order of the
                    ' header columns.
                    For Each SmpPnt As Point3d In New Point3d() {SmpPts(0), SmpPts(1), SmpPts(2)}
                        RowVal.Add(SmpPnt.X.ToString("0.0000", InvCul)) : RowVal.Add(SmpPnt.Y.ToString("0.0000", InvCul)) : RowVal.Add(SmpPnt.Z.ToString("0.0000", InvCul))
                    Next
                    CsvWrt.WriteLine(String.Join(",", RowVal))
                Next
            End Using
            CurTrn.Commit()
        End Using
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Samples Written: " & FilNam, True)
    End Sub

    ''' <summary>
    ''' Scales the selected section views about their insertion points by a factor.
    ''' </summary>
    Public Sub ViewResize()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim VueLst As List(Of ComSections.SectViewData) = ComSections.ViewGetSelection(False)
        If VueLst.Count = 0 Then Exit Sub
        Dim SclOpt As New PromptDoubleOptions(vbCrLf & "DS> Scale Factor: ")
        SclOpt.AllowNegative = False : SclOpt.AllowZero = False
        ' The default is the last factor entered, stored under MapWorks/SecVueSiz/SclFac, or 1.0
        ' when none is stored. The prompt refuses zero and negative factors.
        SclOpt.DefaultValue = CDbl(GenRegistry.RegGetValue("MapWorks", "SecVueSiz", "SclFac", 1.0))
        Dim SclRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(SclOpt)
        If SclRes.Status <> PromptStatus.OK Then Exit Sub
        ' The factor is stored before any view is scaled, so the next run offers it again.
        GenRegistry.RegPutValue("MapWorks", "SecVueSiz", "SclFac", SclRes.Value)
        Using CurTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            For Each VueDat As ComSections.SectViewData In VueLst
                Dim VueRef As BlockReference = CType(CurTrn.GetObject(VueDat.OidVal, OpenMode.ForWrite), BlockReference)
                ' Scaling about Position keeps each view's insertion point fixed. A factor of 2
                ' doubles every distance from that point.
                VueRef.TransformBy(Matrix3d.Scaling(SclRes.Value, VueRef.Position))
            Next
            CurTrn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Writes the selected section lines in the HEC-RAS GIS exchange format (spatial data file):
    ''' one cross section a line, with its station, cut line and surface line.
    ''' </summary>
    Public Sub HecRasExport()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim SecIds As List(Of ObjectId) = SelectTagged("DSMW_SECSRC", "DS> Select Section Lines ...")
        If SecIds.Count = 0 Then Exit Sub
        Dim FilNam As String = AskFile("HEC-RAS Spatial Data (*.sdf)|*.sdf", "sdf")
        If FilNam = "" Then Exit Sub
        Using CurTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim SecLst As New List(Of KeyValuePair(Of ComSections.SectionInfo, List(Of Point3d)))
            ' The extents grow over every vertex of every kept section, so the header box covers
            ' all the cut lines.
            Dim ExtBox As New Extents3d
            For Each SecOid As ObjectId In SecIds
                Dim SecEnt As Entity = CType(CurTrn.GetObject(SecOid, OpenMode.ForRead), Entity)
                Dim SecPts As List(Of Point3d) = SectionPoints(SecEnt, CurTrn)
                ' Sections with fewer than two vertices are left out of both the list and the
                ' extents.
                If SecPts.Count < 2 Then Continue For
                For Each SecPnt As Point3d In SecPts
                    ExtBox.AddPoint(SecPnt)
                Next
                SecLst.Add(New KeyValuePair(Of ComSections.SectionInfo, List(Of Point3d))(ComSections.GetSectionInfo(SecEnt, True), SecPts))
            Next
            ' Sections are written in ascending station order. List.Sort is not stable, so
            ' sections with equal stations may come out in any order.
            SecLst.Sort(Function(FstSec, SecSec) FstSec.Key.StaVal.CompareTo(SecSec.Key.StaVal))
            Using SdfWrt As New StreamWriter(FilNam, False, System.Text.Encoding.ASCII)
                SdfWrt.WriteLine("BEGIN HEADER:")
                ' Only meters give METRIC. Every other unit setting, unitless included, is written
                ' as ENGLISH.
                SdfWrt.WriteLine("  UNITS: " & If(SupExtDatabase.ActDbs.Insunits = UnitsValue.Meters, "METRIC", "ENGLISH"))
                SdfWrt.WriteLine("  NUMBER OF CROSS-SECTIONS: " & SecLst.Count)
                ' The extent block is written only when there is at least one section, because an
                ' Extents3d with no points added has no real corners.
                If SecLst.Count > 0 Then
                    SdfWrt.WriteLine("  SPATIAL EXTENT:")
                    SdfWrt.WriteLine("    XMIN: " & ExtBox.MinPoint.X.ToString("0.000", InvCul))
                    SdfWrt.WriteLine("    YMIN: " & ExtBox.MinPoint.Y.ToString("0.000", InvCul))
                    SdfWrt.WriteLine("    XMAX: " & ExtBox.MaxPoint.X.ToString("0.000", InvCul))
                    SdfWrt.WriteLine("    YMAX: " & ExtBox.MaxPoint.Y.ToString("0.000", InvCul))
                End If
                SdfWrt.WriteLine("END HEADER:")
                SdfWrt.WriteLine()
                SdfWrt.WriteLine("BEGIN CROSS-SECTIONS:")
                For Each SecItm As KeyValuePair(Of ComSections.SectionInfo, List(Of Point3d)) In SecLst
                    SdfWrt.WriteLine("  CROSS-SECTION:")
                    ' The series name serves as both stream and reach. A section without a series
                    ' gets the fixed names STREAM and REACH.
                    SdfWrt.WriteLine("    STREAM ID: " & If(GenStrings.IsValid(SecItm.Key.SerNam), SecItm.Key.SerNam, "STREAM"))
                    SdfWrt.WriteLine("    REACH ID: " & If(GenStrings.IsValid(SecItm.Key.SerNam), SecItm.Key.SerNam, "REACH"))
                    SdfWrt.WriteLine("    STATION: " & SecItm.Key.StaVal.ToString("0.000", InvCul))
                    SdfWrt.WriteLine("    CUT LINE:")
                    ' The cut line holds the plan coordinates of the vertices. The surface line
                    ' below repeats the same vertices with their elevations.
                    For Each SecPnt As Point3d In SecItm.Value
                        SdfWrt.WriteLine("      " & SecPnt.X.ToString("0.000", InvCul) & ", " & SecPnt.Y.ToString("0.000", InvCul))
                    Next
                    SdfWrt.WriteLine("    SURFACE LINE:")
                    For Each SecPnt As Point3d In SecItm.Value
                        SdfWrt.WriteLine("      " & SecPnt.X.ToString("0.000", InvCul) & ", " & SecPnt.Y.ToString("0.000", InvCul) & ", " & SecPnt.Z.ToString("0.000", InvCul))
                    Next
                    SdfWrt.WriteLine("  END:")
                    SdfWrt.WriteLine()
                Next
                SdfWrt.WriteLine("END CROSS-SECTIONS:")
            End Using
            CurTrn.Commit()
        End Using
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Cross Sections Written: " & FilNam, True)
    End Sub

    ''' <summary>
    ''' Reads the cross sections of a HEC-RAS GIS exchange file and draws each surface line as a 3d
    ''' polyline on the layer HECRAS-SECTIONS, tagged as a section line with its stream as series
    ''' and its station.
    ''' </summary>
    Public Sub HecRasImport()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim FilNam As String = ""
        Using FilDlg As New OpenFileDialog
            FilDlg.Filter = "HEC-RAS Spatial Data (*.sdf)|*.sdf"
            FilDlg.Title = "Import Cross Sections"
            If FilDlg.ShowDialog <> DialogResult.OK Then Exit Sub
            FilNam = FilDlg.FileName
        End Using
        Dim SecCnt As Integer = 0
        Using CurTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim ActDbs As Database = SupExtDatabase.ActDbs
            ' The application name has to be registered in the drawing before XData can be set on
            ' the new polylines.
            SupExtDatabase.RegAppAdd(ActDbs, "DSMW_SECSRC")
            Dim LayOid As ObjectId = SupExtDatabase.LayerAdd(ActDbs, "HECRAS-SECTIONS", -1)
            Dim ModSpc As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
            Dim SerNam As String = "", StaStr As String = "", InSurf As Boolean = False
            Dim SurPts As New List(Of Point3d)
            ' The file is read as a state machine over trimmed lines. Keywords are matched in
            ' upper case, but the values keep their original casing.
            For Each RawLin As String In File.ReadAllLines(FilNam)
                Dim CurLin As String = RawLin.Trim
                Dim UprLin As String = CurLin.ToUpper
                ' Each CROSS-SECTION: header resets the state, so points left over from a section
                ' that had no END: line are dropped.
                If UprLin.StartsWith("CROSS-SECTION:") Then
                    SerNam = "" : StaStr = "" : SurPts.Clear() : InSurf = False
                ElseIf UprLin.StartsWith("STREAM ID:") Then
                    ' The offset 10 is the length of "STREAM ID:". Because the line was trimmed,
                    ' the key starts at index 0.
                    SerNam = CurLin.Substring(10).Trim
                ElseIf UprLin.StartsWith("STATION:") Then
                    ' The offset 8 is the length of "STATION:". The station is kept as text and
                    ' stored in the xdata unchanged.
                    StaStr = CurLin.Substring(8).Trim
                ElseIf UprLin.StartsWith("SURFACE LINE:") Then
                    InSurf = True
                ElseIf UprLin.EndsWith(":") Then
                    InSurf = False
                    ' A polyline is drawn only at END: and only from two or more surface points.
                    ' Headers such as END CROSS-SECTIONS: fail the exact "END:" test.
                    If UprLin = "END:" AndAlso SurPts.Count > 1 Then
                        Dim SecPly As New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(SurPts.ToArray), False)
                        SecPly.SetDatabaseDefaults()
                        SecPly.LayerId = LayOid
                        ModSpc.AppendEntity(SecPly)
                        CurTrn.AddNewlyCreatedDBObject(SecPly, True)
                        ' The xdata holds the application name followed by the text fields "2.0",
                        ' an empty field, the series and the station.
                        Using XtdBuf As New ResultBuffer(New TypedValue(1001, "DSMW_SECSRC"), New TypedValue(1000, "2.0"),
                                                         New TypedValue(1000, ""), New TypedValue(1000, SerNam),
                                                         New TypedValue(1000, StaStr))
                            SecPly.XData = XtdBuf
                        End Using
                        SecCnt += 1
                        ' Clearing here keeps a second END: from drawing the same points again.
                        SurPts.Clear()
                    End If
                ElseIf InSurf AndAlso CurLin <> "" Then
                    Dim CrdStr As String() = CurLin.Split(","c)
                    Dim CrdVal(2) As Double
                    ' A coordinate line needs at least three numeric fields, and any fields past
                    ' the third are ignored. Lines that fail to parse are skipped without a
                    ' message.
                    If CrdStr.Length >= 3 AndAlso Double.TryParse(CrdStr(0).Trim, NumberStyles.Float, InvCul, CrdVal(0)) AndAlso
                       Double.TryParse(CrdStr(1).Trim, NumberStyles.Float, InvCul, CrdVal(1)) AndAlso
                       Double.TryParse(CrdStr(2).Trim, NumberStyles.Float, InvCul, CrdVal(2)) Then
                        SurPts.Add(New Point3d(CrdVal(0), CrdVal(1), CrdVal(2)))
                    End If
                End If
            Next
            CurTrn.Commit()
        End Using
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Cross Sections Read: " & SecCnt, True)
    End Sub

    ' Entities carrying the application's xdata, picked by the user.
    Private Function SelectTagged(ByVal AppNam As String, ByVal PmtStr As String) As List(Of ObjectId)
        Dim SelIds As New List(Of ObjectId)
        SupExtEditor.ActEdt.WriteMessage(vbLf & PmtStr)
        ' Group code 1001 in the filter limits the selection to entities carrying xdata registered
        ' under AppNam.
        Dim SelFlt As New SelectionFilter(New TypedValue() {New TypedValue(1001, AppNam)})
        Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFlt)
        If SelRes.Status = PromptStatus.OK Then SelIds.AddRange(SelRes.Value.GetObjectIds)
        Return SelIds
    End Function

    ' A width asked for and remembered under KeyNam.
    Private Function AskWidth(ByVal PmtStr As String, ByVal KeyNam As String, ByRef WidVal As Double) As Boolean
        Dim WidOpt As New PromptDistanceOptions(vbCrLf & PmtStr)
        WidOpt.AllowNegative = False : WidOpt.AllowZero = False
        ' Each key remembers its own last width, starting at 50 when nothing is stored. KeyNam
        ' keeps the left and right widths apart.
        WidOpt.DefaultValue = CDbl(GenRegistry.RegGetValue("MapWorks", "SecSmpExt", KeyNam, 50.0))
        Dim WidRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(WidOpt)
        If WidRes.Status <> PromptStatus.OK Then Return False
        WidVal = WidRes.Value
        GenRegistry.RegPutValue("MapWorks", "SecSmpExt", KeyNam, WidVal)
        Return True
    End Function

    ' A file name to write, or "" when the dialog is cancelled.
    Private Function AskFile(ByVal FltStr As String, ByVal DefExt As String) As String
        Using FilDlg As New SaveFileDialog
            FilDlg.Filter = FltStr
            FilDlg.DefaultExt = DefExt
            FilDlg.Title = "Export File"
            If FilDlg.ShowDialog = DialogResult.OK Then Return FilDlg.FileName
        End Using
        Return ""
    End Function

    ' Unit plan direction from CenPnt toward EndPnt; when they coincide, away from OthPnt.
    Private Function PlanDirection(ByVal CenPnt As Point3d, ByVal EndPnt As Point3d, ByVal OthPnt As Point3d, ByVal UseOth As Boolean) As Vector3d
        Dim DirVec As New Vector3d(EndPnt.X - CenPnt.X, EndPnt.Y - CenPnt.Y, 0)
        ' UseOth controls the fallback. With it set, a zero-length side is turned to point away
        ' from the opposite end.
        If DirVec.Length = 0 AndAlso UseOth Then DirVec = New Vector3d(CenPnt.X - OthPnt.X, CenPnt.Y - OthPnt.Y, 0)
        ' A zero vector is returned as it is, since GetNormal cannot scale it to unit length.
        ' Callers test its Length to skip such lines.
        If DirVec.Length = 0 Then Return DirVec
        Return DirVec.GetNormal
    End Function

    ' Series and station of a sample line: the series from its tag, the station from its alignment.
    Private Sub SampleTag(ByVal SmpEnt As Entity, ByVal CenPnt As Point3d, ByRef SerNam As String, ByRef StaVal As Double)
        Using XtdBuf As ResultBuffer = SmpEnt.GetXDataForApplication("DSMW_SECSMP")
            ' An entity without this application's xdata leaves SerNam and StaVal unchanged.
            If XtdBuf Is Nothing Then Exit Sub
            Dim XtdInf As TypedValue() = XtdBuf.AsArray
            ' Index 3 of the xdata holds the series and index 2 the alignment reference. Each is
            ' read only when the buffer is long enough to hold it.
            If XtdInf.Length > 3 Then SerNam = CStr(XtdInf(3).Value)
            If XtdInf.Length > 2 Then
                Dim AliOid As ObjectId = SupExtObjectId.ObjMix2Oid(XtdInf(2).Value)
                If Not AliOid.IsNull AndAlso AliOid.IsValid Then
                    Dim AliInf As Alignments.AlignInfo = Alignments.GetInfo(AliOid)
                    ' ObjectId.GetObject opens the alignment in the top transaction, which is the
                    ' one SampleExport has open around this call.
                    Dim AliCrv As Curve = TryCast(AliOid.GetObject(OpenMode.ForRead), Curve)
                    ' The station is the alignment's start station plus the distance along the
                    ' curve to the point nearest the centre. Example: BegSta 1000 and a nearest
                    ' point 235.5 along the curve give 1235.5.
                    If AliCrv IsNot Nothing Then StaVal = AliInf.BegSta + AliCrv.GetDistAtPoint(AliCrv.GetClosestPointTo(CenPnt, False))
                End If
            End If
        End Using
    End Sub

    ' Vertices of a section line.
    Private Function SectionPoints(ByVal SecEnt As Entity, ByVal CurTrn As Transaction) As List(Of Point3d)
        Dim SecPts As New List(Of Point3d)
        ' Only 3d polylines and lightweight polylines give points; any other entity gives an empty
        ' list, which HecRasExport then skips. Arc bulges are ignored and only the vertices are
        ' taken.
        If TypeOf SecEnt Is Polyline3d Then
            For Each VtxOid As ObjectId In CType(SecEnt, Polyline3d)
                ' Each vertex of a 3d polyline is its own object, so it has to be opened through
                ' the transaction to read its position.
                SecPts.Add(CType(CurTrn.GetObject(VtxOid, OpenMode.ForRead), PolylineVertex3d).Position)
            Next
        ElseIf TypeOf SecEnt Is Polyline Then
            Dim SecPol As Polyline = CType(SecEnt, Polyline)
            For VtxIdx As Integer = 0 To SecPol.NumberOfVertices - 1
                ' GetPoint3dAt gives each vertex in world coordinates, at the polyline's
                ' elevation.
                SecPts.Add(SecPol.GetPoint3dAt(VtxIdx))
            Next
        End If
        Return SecPts
    End Function

End Module
