' Exports chosen drawing data to a LandXML 1.2 file from a dialog. The load handler fills four
' list boxes with alignments, parcels, point groups and surfaces, and selects every entry. Accept
' writes the XML by hand inside one transaction, with fixed indentation: first Units and
' Application, then Alignments, Parcels, CgPoints and Surfaces, each only when its list has a
' selection. Alignment and parcel polylines become Line or Curve elements segment by segment from
' their vertex bulges, points are looked up by name among all survey points, and TIN surfaces are
' written as numbered points and faces. Coordinates are always written northing first, then
' easting, in invariant culture.
Imports AcadDatabaseTables
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp
Imports SupportApp

Imports System.IO
Imports System.Text
Imports System.Globalization

''' <summary>
''' Event handlers for the export dialog: each All and None button sets or clears every item in its
''' list box, and Accept does the whole export in one pass.
''' </summary>
Public Class AppXmlExport
    ''' <summary>
    ''' Starts True and is cleared only at the end of MainForm_Load, so it marks whether the form is
    ''' still being set up.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Help topic key that ShoHlp_Click passes to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "DwgXmlExp"

    ''' <summary>
    ''' Writes the whole file, then closes the form; nothing is written unless the file name passes
    ''' validation.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        If GenStrings.IsValid(FilNam.Text) Then
            ' Taken once, so the header date and time agree and the elapsed time echoed at the end
            ' is measured from this moment.
            Dim objNow As Date = Now
            EchoString(ActEdt, "DS> Creating Output File ... ")
            ' Lets the command line show the progress message before the export blocks the
            ' interface.
            GenSystem.DoEvents()
            ' Drawing objects are read inside this transaction, which is committed only after the
            ' stream has been closed.
            Using objTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim objPrj As Project.PrjDatRec = Project.SystemDetails
                ' False overwrites any existing file, and UTF8Encoding(False) writes UTF-8 without
                ' a byte order mark.
                Using objStrm As New System.IO.StreamWriter(FilNam.Text, False, New System.Text.UTF8Encoding(False))

                    'Write XML Heriarchy
                    objStrm.WriteLine("<?xml version='1.0'?>")
                    ' Date and time use invariant culture, so they keep the schema's fixed
                    ' yyyy-MM-dd and HH:mm:ss form whatever the user's locale.
                    objStrm.WriteLine("<LandXML xmlns='http://www.landxml.org/schema/LandXML-1.2' xmlns:xsi='http://www.w3.org/2001/XMLSchema-instance' xsi:schemaLocation='http://www.landxml.org/schema/LandXML-1.2 http://www.landxml.org/schema/LandXML-1.2/LandXML-1.2.xsd' date='" & objNow.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture) & "' time='" & objNow.ToString("HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "' version='1.2' language='English' readOnly='false'>")
                    ' The project name is the output file name without its folder or extension, so
                    ' Site.xml gives Site.
                    objStrm.WriteLine(String.Concat("<Project name='", Path.GetFileNameWithoutExtension(FilNam.Text), "'/>"))
                    objStrm.WriteLine(String.Concat(StrDup(2, " "), "<Units>"))
                    'Write Units
                    Select Case objPrj.UniVal
                        ' A unit value of 2 writes imperial feet and 6 writes metric meters; any
                        ' other value leaves the Units element empty.
                        Case 2 'Imperial
                            objStrm.WriteLine(String.Concat(StrDup(4, " "), "<Imperial linearUnit='foot' areaUnit='squareFoot' volumeUnit='cubicYard' angularUnit='decimal degrees' directionUnit='decimal degrees' temperatureUnit='fahrenheit' pressureUnit='inHG'/>"))
                        Case 6 'Metric
                            objStrm.WriteLine(String.Concat(StrDup(4, " "), "<Metric linearUnit='meter' areaUnit='squareMeter' volumeUnit='cubicMeter' angularUnit='decimal degrees' directionUnit='decimal degrees' temperatureUnit='fahrenheit' pressureUnit='inHG'/>"))
                    End Select
                    objStrm.WriteLine(String.Concat(StrDup(2, " "), "</Units>"))
                    ' Reports this assembly's version number as the application version.
                    objStrm.WriteLine(String.Concat(StrDup(2, " "), "<Application name='MapWorks' version='", My.Application.Info.Version.ToString, "' manufacturer='AlreMex LLC' manufacturerURL='www.alremex.com'/>"))
                    ' Loop counter shared by the alignment and parcel loops below.
                    Dim intCnt As Integer
                    Dim iK As Integer
                    ' When no alignment is selected, the Alignments element is left out entirely.
                    If AliLst.SelectedItems.Count > 0 Then
                        'Write Alignments
                        objStrm.WriteLine(String.Concat(StrDup(2, " "), "<Alignments>"))
                        For Each strNam As String In AliLst.SelectedItems
                            Dim objInf As Alignments.AlignInfo = Alignments.GetInfo(strNam)
                            ' Opened only to test whether the horizontal polyline is closed; the
                            ' vertices come from Alignments.GetPolyLine.
                            Dim objPly As Polyline = objInf.HorOid.GetObject(OpenMode.ForRead)
                            Dim lstVrt As List(Of Vertex3d) = GenFigures.GetData(Alignments.GetPolyLine(objInf.HorOid))
                            ' For a closed polyline the first vertex is appended again, so the
                            ' loop below also writes the closing segment back to the start.
                            If SupExtEntity.IsClosed(objPly) Then lstVrt.Add(lstVrt.Item(0))
                            Dim lstPnt As List(Of Point3d) = Vertex3dList.Points(lstVrt)
                            objStrm.WriteLine(String.Concat(StrDup(4, " "), "<Alignment name='", System.Security.SecurityElement.Escape(strNam), "' staStart='", objInf.BegSta.ToString(CultureInfo.InvariantCulture), "' length='", objInf.TotLen.ToString(CultureInfo.InvariantCulture), "'>"))
                            objStrm.WriteLine(String.Concat(StrDup(6, " "), "<CoordGeom>"))
                            Dim dblBlg As Double
                            Dim pntBeg As Point3d
                            Dim pntEnd As Point3d
                            ' Each pass writes the segment from vertex i to vertex i+1 using
                            ' vertex i's bulge, so n vertices give n-1 segments: an open 4-vertex
                            ' alignment yields 3 elements, and a closed one yields 4 after the
                            ' append above.
                            For intCnt = 0 To lstVrt.Count - 2
                                pntBeg = lstPnt.Item(intCnt + 0)
                                pntEnd = lstPnt.Item(intCnt + 1)
                                dblBlg = lstVrt(intCnt).Bulge
                                ' A bulge of exactly zero means a straight segment; any other
                                ' value is an arc whose sign sets its direction.
                                If dblBlg.Equals(0) Then
                                    objStrm.WriteLine(String.Concat(StrDup(8, " "), "<Line>"))
                                    objStrm.WriteLine(String.Concat(StrDup(10, " "), "<Start>", pntBeg.Y.ToString("F8", CultureInfo.InvariantCulture), " ", pntBeg.X.ToString("F8", CultureInfo.InvariantCulture), "</Start>"))
                                    objStrm.WriteLine(String.Concat(StrDup(10, " "), "<End>", pntEnd.Y.ToString("F8", CultureInfo.InvariantCulture), " ", pntEnd.X.ToString("F8", CultureInfo.InvariantCulture), "</End>"))
                                    objStrm.WriteLine(String.Concat(StrDup(8, " "), "</Line>"))
                                Else
                                    ' Rebuilds the arc from the chord end points and the bulge so
                                    ' that its center and radius can be written; the arc is
                                    ' disposed at End Using.
                                    Using objArc As CircularArc3d = CircularArcBy.ChordBulge(pntBeg, pntEnd, dblBlg, ExtCircularArc.ArcDirFromBulge(dblBlg))
                                        ' rot is cw or ccw according to the rebuilt arc's sense,
                                        ' and the radius is in drawing units with invariant
                                        ' formatting.
                                        objStrm.WriteLine(String.Concat(StrDup(8, " "), "<Curve rot='", IIf(ExtCircularArc.Clockwise(objArc), "cw", "ccw"), "' radius='", objArc.Radius.ToString(CultureInfo.InvariantCulture), "' crvType='arc'>"))
                                        objStrm.WriteLine(String.Concat(StrDup(10, " "), "<Start>", pntBeg.Y.ToString("F8", CultureInfo.InvariantCulture), " ", pntBeg.X.ToString("F8", CultureInfo.InvariantCulture), "</Start>"))
                                        objStrm.WriteLine(String.Concat(StrDup(10, " "), "<Center>", objArc.Center.Y.ToString("F8", CultureInfo.InvariantCulture), " ", objArc.Center.X.ToString("F8", CultureInfo.InvariantCulture), "</Center>"))
                                        objStrm.WriteLine(String.Concat(StrDup(10, " "), "<End>", pntEnd.Y.ToString("F8", CultureInfo.InvariantCulture), " ", pntEnd.X.ToString("F8", CultureInfo.InvariantCulture), "</End>"))
                                        objStrm.WriteLine(String.Concat(StrDup(8, " "), "</Curve>"))
                                    End Using
                                End If
                            Next
                            objStrm.WriteLine(String.Concat(StrDup(6, " "), "</CoordGeom>"))
                            objStrm.WriteLine(String.Concat(StrDup(4, " "), "</Alignment>"))
                        Next
                        objStrm.WriteLine(String.Concat(StrDup(2, " "), "</Alignments>"))
                    End If
                    'Write Parcels
                    If ParLst.SelectedItems.Count > 0 Then
                        ' Every selected parcel goes into one Parcels collection named Common.
                        objStrm.WriteLine(String.Concat(StrDup(2, " "), "<Parcels name='Common'>"))
                        For Each strNam As String In ParLst.SelectedItems
                            Dim objInf As Parcels.ParcelInfo = Parcels.GetData(strNam)
                            ' Uses the boundary polyline straight from the record returned by
                            ' Parcels.GetData.
                            Dim objPly As Polyline = objInf.PlnObj
                            Dim lstVrt As List(Of Vertex3d) = GenFigures.GetData(objPly)
                            Dim lstPnt As List(Of Point3d) = Vertex3dList.Points(lstVrt)
                            ' SecurityElement.Escape turns ampersands, quotes and angle brackets
                            ' into entities so they cannot break the quoted attribute.
                            objStrm.WriteLine(String.Concat(StrDup(4, " "), "<Parcel name='", System.Security.SecurityElement.Escape(strNam), "' area='", objInf.AreVal.ToString(CultureInfo.InvariantCulture), "' desc='", System.Security.SecurityElement.Escape(objInf.DesVal), "'>"))
                            objStrm.WriteLine(String.Concat(StrDup(6, " "), "<CoordGeom>"))
                            Dim dblBlg As Double
                            Dim pntBeg As Point3d
                            Dim pntEnd As Point3d
                            ' Unlike alignments, parcels loop over every vertex and the last one
                            ' wraps to vertex 0, so a boundary is always written closed: 4
                            ' vertices give 4 segments, the fourth from vertex 3 back to vertex 0,
                            ' whether or not the polyline is flagged closed.
                            For intCnt = 0 To lstVrt.Count - 1
                                pntBeg = lstPnt.Item(intCnt + 0)
                                If intCnt < lstVrt.Count - 1 Then
                                    pntEnd = lstPnt.Item(intCnt + 1)
                                Else
                                    pntEnd = lstPnt.Item(0)
                                End If
                                ' The segment takes the bulge of its starting vertex, as in the
                                ' alignment loop.
                                dblBlg = lstVrt(intCnt).Bulge
                                If dblBlg.Equals(0) Then
                                    objStrm.WriteLine(String.Concat(StrDup(8, " "), "<Line>"))
                                    objStrm.WriteLine(String.Concat(StrDup(10, " "), "<Start>", pntBeg.Y.ToString("F8", CultureInfo.InvariantCulture), " ", pntBeg.X.ToString("F8", CultureInfo.InvariantCulture), "</Start>"))
                                    objStrm.WriteLine(String.Concat(StrDup(10, " "), "<End>", pntEnd.Y.ToString("F8", CultureInfo.InvariantCulture), " ", pntEnd.X.ToString("F8", CultureInfo.InvariantCulture), "</End>"))
                                    objStrm.WriteLine(String.Concat(StrDup(8, " "), "</Line>"))
                                Else
                                    Using objArc As CircularArc3d = CircularArcBy.ChordBulge(pntBeg, pntEnd, dblBlg, ExtCircularArc.ArcDirFromBulge(dblBlg))
                                        objStrm.WriteLine(String.Concat(StrDup(8, " "), "<Curve rot='", IIf(ExtCircularArc.Clockwise(objArc), "cw", "ccw"), "' radius='", objArc.Radius.ToString(CultureInfo.InvariantCulture), "' crvType='arc'>"))
                                        objStrm.WriteLine(String.Concat(StrDup(10, " "), "<Start>", pntBeg.Y.ToString("F8", CultureInfo.InvariantCulture), " ", pntBeg.X.ToString("F8", CultureInfo.InvariantCulture), "</Start>"))
                                        objStrm.WriteLine(String.Concat(StrDup(10, " "), "<Center>", objArc.Center.Y.ToString("F8", CultureInfo.InvariantCulture), " ", objArc.Center.X.ToString("F8", CultureInfo.InvariantCulture), "</Center>"))
                                        objStrm.WriteLine(String.Concat(StrDup(10, " "), "<End>", pntEnd.Y.ToString("F8", CultureInfo.InvariantCulture), " ", pntEnd.X.ToString("F8", CultureInfo.InvariantCulture), "</End>"))
                                        objStrm.WriteLine(String.Concat(StrDup(8, " "), "</Curve>"))
                                    End Using
                                End If
                            Next
                            objStrm.WriteLine(String.Concat(StrDup(6, " "), "</CoordGeom>"))
                            objStrm.WriteLine(String.Concat(StrDup(4, " "), "</Parcel>"))
                        Next
                        'End Parcels
                        objStrm.WriteLine(StrDup(2, " ") & "</Parcels>")
                    End If
                    'Write CgPoints
                    If PntLst.SelectedItems.Count > 0 Then
                        'Dictionary of Survey Points
                        Dim lstPts As List(Of SurveyPoint) = Points.GetAll
                        ' Keyed by point name; the first point found for a name is kept and later
                        ' duplicates are ignored, so each name maps to a single point.
                        Dim dctPts As New SortedDictionary(Of String, SurveyPoint)
                        For Each objPnt As SurveyPoint In lstPts
                            If Not dctPts.ContainsKey(objPnt.Point) Then Call dctPts.Add(objPnt.Point, objPnt)
                        Next
                        'Build Complete List
                        Dim lstTot As New List(Of String)
                        ' Each selected group is expanded to its range string and then to
                        ' individual point names, which are merged into one list through CheckAdd.
                        For Each strVal As String In PntLst.SelectedItems
                            Dim strExp As String = Points.GroupRange(strVal)
                            Dim lstExp As List(Of String) = Points.RangeList(strExp)
                            For Each strPnt As String In lstExp
                                GenStrings.CheckAdd(lstTot, strPnt)
                            Next
                        Next
                        ' Sorting numeric-alpha makes the output follow point numbers rather than
                        ' the order in which groups were selected.
                        GenStrings.SortNumericAlpha(lstTot)
                        objStrm.WriteLine(String.Concat(StrDup(2, " "), "<CgPoints>"))
                        For Each strPnt As String In lstTot
                            ' Names from a group range that have no matching point in the drawing
                            ' are skipped here.
                            If dctPts.ContainsKey(strPnt) Then
                                Dim objPnt As SurveyPoint = dctPts.Item(strPnt)
                                ' Apostrophes are removed from the raw description before
                                ' escaping; northing and easting get eight decimals and elevation
                                ' gets six.
                                objStrm.WriteLine(String.Concat(StrDup(4, " "), "<CgPoint name='", System.Security.SecurityElement.Escape(objPnt.Point), "' code='", System.Security.SecurityElement.Escape(objPnt.RawDescription.Replace("'", "")), "'>", objPnt.Northing.ToString("F8", CultureInfo.InvariantCulture), " ", objPnt.Easting.ToString("F8", CultureInfo.InvariantCulture), " ", objPnt.Elevation.ToString("F6", CultureInfo.InvariantCulture), "</CgPoint>"))
                            End If
                        Next
                        objStrm.WriteLine(String.Concat(StrDup(2, " "), "</CgPoints>"))
                        ' A second pass writes one named CgPoints element per group, listing its
                        ' members only as pntRef references to the points written above.
                        For Each strVal As String In PntLst.SelectedItems
                            ' The all-points entry is skipped, matched without regard to case
                            ' through ToUpper, because the full list above already holds those
                            ' points.
                            If Not strVal.ToUpper.Equals("_ALL POINTS") Then
                                objStrm.WriteLine(String.Concat(StrDup(2, " "), "<CgPoints name='", System.Security.SecurityElement.Escape(strVal), "'>"))
                                Dim strExp As String = Points.GroupRange(strVal)
                                Dim lstExp As List(Of String) = Points.RangeList(strExp)
                                For Each strPnt As String In lstExp
                                    ' A reference is written for every name the range yields,
                                    ' including names skipped above for having no point.
                                    objStrm.WriteLine(String.Concat(StrDup(4, " "), "<CgPoint pntRef='", System.Security.SecurityElement.Escape(strPnt), "'></CgPoint>"))
                                Next
                                objStrm.WriteLine(String.Concat(StrDup(2, " "), "</CgPoints>"))
                            End If
                        Next
                    End If
                    'Export Surfaces
                    If SurLst.SelectedItems.Count > 0 Then
                        objStrm.WriteLine(String.Concat(StrDup(2, " "), "<Surfaces>"))
                        'Surfaces
                        For Each strVal As String In SurLst.SelectedItems
                            ' The list shows display names; KeyName maps each one to its stored
                            ' key, whose first three characters give the surface type.
                            Dim strNam As String = Surfaces.KeyName(strVal)
                            Dim strTyp As String = strNam.Substring(0, 3)
                            Dim strCre As String = strNam.Substring(strNam.Length - 3)
                            ' Only TIN keys produce a Surface element; other types are passed
                            ' over, so Surfaces can end up empty when none of the selections is a
                            ' TIN.
                            Select Case strTyp
                                Case "TIN"
                                    Dim objTin As New TinSurface
                                    ' Turns off prompts while loading, so the export runs without
                                    ' user interaction.
                                    objTin.ShowPrompt(False)
                                    objTin.LoadTin(strNam, False)
                                    Dim objExt As Extents3d = objTin.Extents
                                    Dim lstPts As List(Of Point3d) = objTin.Points
                                    Dim lstTri As List(Of TinSupport.TinTriangle) = objTin.GetTriangleIds
                                    objStrm.WriteLine(String.Concat(StrDup(4, " "), "<Surface name='", System.Security.SecurityElement.Escape(strVal), "' desc='", System.Security.SecurityElement.Escape(objTin.Description), "'>"))
                                    ' SourceData is written empty; the geometry is carried by the
                                    ' Definition element below.
                                    objStrm.WriteLine(String.Concat(StrDup(6, " "), "<SourceData>"))
                                    objStrm.WriteLine(String.Concat(StrDup(6, " "), "</SourceData>"))
                                    ' The maximum and minimum elevations come from the Z values of
                                    ' the surface extents.
                                    objStrm.WriteLine(String.Concat(StrDup(6, " "), "<Definition surfType='TIN' elevMax='", objExt.MaxPoint.Z.ToString(CultureInfo.InvariantCulture), "' elevMin='", objExt.MinPoint.Z.ToString(CultureInfo.InvariantCulture), "'>"))
                                    objStrm.WriteLine(String.Concat(StrDup(8, " "), "<Pnts>"))
                                    ' Point ids are one-based: list index 0 is written as id 1.
                                    For intP As Integer = 0 To lstPts.Count - 1
                                        Dim pntVal As Point3d = lstPts(intP)
                                        ' Invariant culture keeps a decimal point in the triple;
                                        ' these numbers use default formatting rather than the
                                        ' fixed decimals used elsewhere.
                                        Dim strVrt As String = String.Format(CultureInfo.InvariantCulture, "{0} {1} {2}", pntVal.Y, pntVal.X, pntVal.Z)
                                        objStrm.WriteLine(String.Concat(StrDup(10, " "), "<P id='", Format(intP + 1, ""), "'>", strVrt, "</P>"))
                                    Next
                                    objStrm.WriteLine(String.Concat(StrDup(8, " "), "</Pnts>"))
                                    objStrm.WriteLine(String.Concat(StrDup(8, " "), "<Faces>"))
                                    ' Triangle indices count from zero into the point list, so 1
                                    ' is added to each to match the one-based P ids; a triangle
                                    ' 0,1,2 is written as 1 2 3.
                                    For objId As Long = 0 To lstTri.Count - 1
                                        objStrm.WriteLine(String.Format(String.Concat(StrDup(10, " "), "<F>{0} {1} {2}</F>"), lstTri(objId).Id1 + 1, lstTri(objId).Id2 + 1, lstTri(objId).Id3 + 1))
                                    Next
                                    objStrm.WriteLine(String.Concat(StrDup(8, " "), "</Faces>"))
                                    objStrm.WriteLine(String.Concat(StrDup(6, " "), "</Definition>"))
                                    objStrm.WriteLine(String.Concat(StrDup(4, " "), "</Surface>"))
                                    ' Drops the reference before the next selected surface is
                                    ' loaded.
                                    objTin = Nothing
                            End Select
                        Next
                        objStrm.WriteLine(String.Concat(StrDup(2, " "), "</Surfaces>"))
                    End If
                    ' Closes the root element opened in the header.
                    objStrm.WriteLine("</LandXML>")
                    objStrm.Close()
                End Using
                ' Committed only once the file is complete; an exception while writing leaves the
                ' transaction uncommitted when End Using disposes it.
                objTrans.Commit()
            End Using
            ' Adds the elapsed time in seconds, to four decimals, to the progress message.
            EchoString(ActEdt, "DS> Creating Output File ... " & Now.Subtract(objNow).TotalSeconds.ToString("0.0000 Seconds"), True)
            GenSystem.DoEvents()
            Me.Close()
        Else
            MsgBox("No Output File Designated", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Selects every alignment; MainForm_Load also calls it directly to preselect the list.
    ''' </summary>
    Private Sub AliAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliAll.Click
        Dim intCnt As Integer
        For intCnt = 0 To AliLst.Items.Count - 1
            AliLst.SetSelected(intCnt, True)
        Next
    End Sub

    ''' <summary>
    ''' Clears the alignment selection, so Accept leaves the Alignments section out.
    ''' </summary>
    Private Sub AliNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliNon.Click
        Dim intCnt As Integer
        For intCnt = 0 To AliLst.Items.Count - 1
            AliLst.SetSelected(intCnt, False)
        Next
    End Sub

    ''' <summary>
    ''' Closes the form without writing anything.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The save dialog only stores the chosen path in FilNam; the file itself is created later in
    ''' Accept_Click.
    ''' </summary>
    Private Sub FilSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilSel.Click
        Using objSelFil As New System.Windows.Forms.SaveFileDialog()
            objSelFil.Filter = "LandXml Files (*.xml)|*.xml"
            objSelFil.Title = "Specify Output File"
            ' Starts in the folder of the active drawing.
            objSelFil.InitialDirectory = DwgPath(ActEdt)
            If objSelFil.ShowDialog() = DialogResult.OK Then FilNam.Text = objSelFil.FileName
        End Using
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    ''' <summary>
    ''' Escape reaches this handler because MainForm_Load sets KeyPreview, so the form sees keys
    ''' before the focused control does.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    ''' <summary>
    ''' Applies the theme, fills and preselects the lists, and suggests an output file name.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        ' Data for the lists is read inside a transaction that is committed at the end.
        Using objTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim lst As List(Of String) = Alignments.GetList
            If lst.Count > 0 Then
                AliLst.Items.AddRange(lst.ToArray)
                ' Each non-empty list is filled and fully selected by calling its All handler
                ' directly.
                Call AliAll_Click(Nothing, Nothing)
            End If
            lst = Parcels.List
            If lst.Count > 0 Then
                ParLst.Items.AddRange(lst.ToArray)
                Call ParAll_Click(Nothing, Nothing)
            End If
            lst = Points.GroupNames
            If lst.Count > 0 Then
                PntLst.Items.AddRange(lst.ToArray)
                Call PntAll_Click(Nothing, Nothing)
            End If
            ' Only the dictionary keys are shown; Accept_Click maps them back through
            ' Surfaces.KeyName.
            Dim dct As Dictionary(Of String, String) = Surfaces.GetNameDict
            If dct.Count > 0 Then
                For Each kvp As KeyValuePair(Of String, String) In dct
                    SurLst.Items.Add(kvp.Key)
                Next
                Call SurAll_Click(Nothing, Nothing)
            End If
            objTrans.Commit()
        End Using
        ' For a saved drawing, the default output is the drawing's own path with a .xml extension;
        ' for an untitled drawing the box keeps its current text.
        If Titled(ActEdt) Then
            FilNam.Text = Path.ChangeExtension(FullName(ActEdt), ".xml")
        End If
        Me.KeyPreview = True
        ' Marks setup as finished.
        Me.IsInit = False
        ' Focus goes to Accept, so Enter can run the export at once with the preselected lists.
        Accept.Focus()
    End Sub

    ''' <summary>
    ''' Selects every parcel; MainForm_Load also calls it after filling the list.
    ''' </summary>
    Private Sub ParAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParAll.Click
        Dim intCnt As Integer
        For intCnt = 0 To ParLst.Items.Count - 1
            ParLst.SetSelected(intCnt, True)
        Next
    End Sub

    ''' <summary>
    ''' Clears the parcel selection, so Accept leaves the Parcels section out.
    ''' </summary>
    Private Sub ParNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParNon.Click
        Dim intCnt As Integer
        For intCnt = 0 To ParLst.Items.Count - 1
            ParLst.SetSelected(intCnt, False)
        Next
    End Sub

    ''' <summary>
    ''' Selects every point group; MainForm_Load also calls it after filling the list.
    ''' </summary>
    Private Sub PntAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PntAll.Click
        Dim intCnt As Integer
        For intCnt = 0 To PntLst.Items.Count - 1
            PntLst.SetSelected(intCnt, True)
        Next
    End Sub

    ''' <summary>
    ''' Clears the point group selection, so Accept writes no CgPoints elements.
    ''' </summary>
    Private Sub PntNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PntNon.Click
        Dim intCnt As Integer
        For intCnt = 0 To PntLst.Items.Count - 1
            PntLst.SetSelected(intCnt, False)
        Next
    End Sub

    ''' <summary>
    ''' Opens help for this command, using the key in ObjKey.
    ''' </summary>
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Selects every surface; MainForm_Load also calls it after filling the list.
    ''' </summary>
    Private Sub SurAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurAll.Click
        Dim intCnt As Integer
        For intCnt = 0 To SurLst.Items.Count - 1
            SurLst.SetSelected(intCnt, True)
        Next
    End Sub

    ''' <summary>
    ''' Clears the surface selection, so Accept leaves the Surfaces section out.
    ''' </summary>
    Private Sub SurNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurNon.Click
        Dim intCnt As Integer
        For intCnt = 0 To SurLst.Items.Count - 1
            SurLst.SetSelected(intCnt, False)
        Next
    End Sub

End Class
