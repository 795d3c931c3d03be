' Harvests descriptive data from a set of drawing files and writes it to one chosen output.
' Accept_Click gathers paths from either a folder tree or a picked list, skips files that are
' missing, locked, read-only or whose DwgVersInt value is above VersionNum(ActEdt), and opens each
' remaining file as a side database to fill a DataRecord with path, fingerprint, thumbnail,
' extents, coordinate system code and summary properties. The records are then written as CSV, as
' outlines with MText in the active drawing's model space, as KML, or as an HTML report, taking
' the first checked target in that order. Loading and closing the form restore and save the check
' boxes under ObjKey, and TargetCheckChange keeps the output controls and the output file
' extension in step with the chosen target.
Imports System.IO
Imports System.Text
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp

Partial Public Class PrjDwgHarvest

    '============================================================================
    'Program stuff
    Private DwgSys As String = ""
    ''' <summary>
    ''' Registry subkey under which the check boxes are saved and restored, and the topic passed to
    ''' ShowHelp. DwgSys above holds the active drawing's coordinate system code, read once at load;
    ''' when IsInvalid the drawing target is disabled, otherwise it is the code that drawing
    ''' outlines are reprojected into.
    ''' </summary>
    Private ObjKey As String = "PrjDwgHar"

    ''' <summary>
    ''' Saves the seven check-box states on every close, including the Me.Close at the end of a
    ''' successful run and the Cancel button, so MainForm_Load can restore them; each value name
    ''' here must match the one read there.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '============================================================================
        'Intenral Members
        RegPutValue("MapWorks", ObjKey, "OptFol", OptFol.Checked)
        RegPutValue("MapWorks", ObjKey, "OptFil", OptFil.Checked)

        RegPutValue("MapWorks", ObjKey, "TarCsv", TarCsv.Checked)
        RegPutValue("MapWorks", ObjKey, "TarDwg", TarDwg.Checked)
        RegPutValue("MapWorks", ObjKey, "TarKml", TarKml.Checked)

        RegPutValue("MapWorks", ObjKey, "TarRun", TarRun.Checked)
        RegPutValue("MapWorks", ObjKey, "TarRep", TarRep.Checked)
    End Sub
    ''' <summary>
    ''' Restores the saved choices before the controls are synchronised. The last argument of each
    ''' RegGetValue call gives folder source, KML target and TarRun on, the rest off. The order
    ''' matters: the DwgSys test may move a saved drawing target over to KML, and only then is
    ''' TargetCheckChange called directly so the enabled state of the output controls matches the
    ''' final choice.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '============================================================================
        'Setup form when loaded

        'Theme
        '==================================================================
        If DarkTheme(ActEdt) Then SetDark(Me, AppSupport.AppUseBlu)

        'Caption
        '==================================================================
        If Not System.Diagnostics.Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text

        'Intenral Members
        OptFol.Checked = RegGetValue("MapWorks", ObjKey, "OptFol", True)
        OptFil.Checked = RegGetValue("MapWorks", ObjKey, "OptFil", False)

        TarCsv.Checked = RegGetValue("MapWorks", ObjKey, "TarCsv", False)
        TarDwg.Checked = RegGetValue("MapWorks", ObjKey, "TarDwg", False)
        TarKml.Checked = RegGetValue("MapWorks", ObjKey, "TarKml", True)

        TarRun.Checked = RegGetValue("MapWorks", ObjKey, "TarRun", True)
        TarRep.Checked = RegGetValue("MapWorks", ObjKey, "TarRep", False)

        'Active Drawing ... kinda cheesy
        '==================================================================
        FolNam.Text = DwgPath(ActEdt)

        'Target Drawing
        '==================================================================
        DwgSys = Project.DwgCodeGet
        ' When the active drawing has no valid code the drawing target is disabled, and a saved
        ' TarDwg choice is moved to TarKml so the disabled box is not the one left selected.
        If IsInvalid(DwgSys) Then
            TarDwg.Enabled = False
            If TarDwg.Checked Then
                TarKml.Checked = True
            End If
        End If

        '==================================================================
        TargetCheckChange(Nothing, Nothing)

        '==================================================================
        Accept.Focus()
    End Sub
    ''' <summary>
    ''' Opens the help for this form through ShowHelp, keyed by ObjKey.
    ''' </summary>
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        '============================================================================
        'Call HTML Help document specific to this form
        ShowHelp(ActEdt, ObjKey)
    End Sub

    '============================================================================
    'Functional code
    Private Structure DataRecord
        ''' <summary>
        ''' One harvested drawing. DwgNam is the full path from Database.Filename and is reused as
        ''' the CSV name, the MText first line, the KML link target and the report name.
        ''' </summary>
        Public DwgNam As String
        ''' <summary>
        ''' Fingerprint GUID with its braces removed; it names each KML folder and, with hyphens
        ''' also removed, each KML polygon.
        ''' </summary>
        Public DwgSig As String
        ''' <summary>
        ''' Alias taken from the drawing's ProjCode xrecord; it stays Nothing when the xrecord is
        ''' absent or has an unknown tag, and such records are left out of KML and are not
        ''' reprojected in the drawing output.
        ''' </summary>
        Public CrdSys As String
        ''' <summary>
        ''' Extents as stored in the drawing. X is easting and Y northing, which is why every output
        ''' writes Y before X.
        ''' </summary>
        Public MinPnt As Point3d
        Public MaxPnt As Point3d
        ''' <summary>
        ''' Embedded in the KML balloon as base64 only when present.
        ''' </summary>
        Public PrvBmp As Bitmap
        ''' <summary>
        ''' Summary and custom properties keyed with a trailing colon, so outputs print key, a
        ''' space, then the value.
        ''' </summary>
        Public PrpDat As Dictionary(Of String, String)
    End Structure
    ''' <summary>
    ''' Runs the whole harvest. Work starts only if TarFil holds a path or the drawing target is
    ''' chosen, since that target needs no file. ErrMsg carries the first problem to the single
    ''' message box at the end, so a failing branch sets it instead of returning.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        '===================================================================================
        'Verify that we've something to do

        If IsValid(TarFil.Text) Or TarDwg.Checked Then
            '===================================================================================
            'Collect drawing file paths

            Dim ErrMsg As String = ""
            ' Paths come from one source only; if neither option box is checked the list stays
            ' empty and the run ends with the No Qualifying Files Found message.
            Dim PrjDwg As New List(Of String)

            If OptFol.Checked Then '====================================================================================
                If IsValid(FolNam.Text) Then
                    ' Searches the whole tree below FolNam for *.dwg, subfolders included;
                    ' GetFiles throws for a folder that does not exist, and nothing in this method
                    ' catches it.
                    Dim DwgFil() As String = Directory.GetFiles(FolNam.Text, "*.dwg", SearchOption.AllDirectories)
                    PrjDwg.AddRange(DwgFil)
                Else
                    ErrMsg = "No Top Folder Specified"
                End If

            ElseIf OptFil.Checked Then '================================================================================
                ' Each path listed by FilSel_Click is taken as given; the checks in the loop still
                ' apply to every one.
                If FilLst.Items.Count > 0 Then
                    For Each DwgFil As String In FilLst.Items
                        PrjDwg.Add(DwgFil)
                    Next
                Else
                    ErrMsg = "No Point Files Selected"
                End If

            End If

            '===================================================================
            If Not IsValid(ErrMsg) Then '=======================================================================================
                'Reprocess regardless of collector

                If PrjDwg.Count > 0 Then
                    ' Holds only drawings that passed the checks and were read, whereas
                    ' PrjDwg.Count in the closing echo also counts skipped files.
                    Dim DbsRec As New List(Of DataRecord)

                    Dim SrcFil As String

                    For Each DwgPat As String In PrjDwg
                        EchoString(ActEdt, "DS> Processing [" & DwgPat & "]", True)

                        ' SrcFil is reset per file and holds the skip reason; empty means the file
                        ' is read. The tests stop at the first hit, and existence must come first
                        ' because File.GetAttributes throws for a missing file. The lock test
                        ' looks for the same path with a .dwl extension, e.g. C:\Jobs\site.dwg is
                        ' skipped while C:\Jobs\site.dwl exists.
                        SrcFil = ""
                        If Not File.Exists(DwgPat) Then
                            SrcFil = "Skipped, Drawing File Missing!"
                        ElseIf File.Exists(Path.ChangeExtension(DwgPat, ".dwl")) Then
                            SrcFil = "Skipped, Drawing Lock Found!"
                        ElseIf (File.GetAttributes(DwgPat) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                            SrcFil = "Skipped, Drawing is Read Only!"
                        ElseIf DwgVersInt(DwgPat) > VersionNum(ActEdt) Then
                            SrcFil = "Skipped, Drawing Version Higher!"
                        End If

                        If SrcFil.Length = 0 Then
                            Dim SrcRec As New DataRecord
                            Dim USrDbs As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
                            ' Database(False, True) creates an empty database with no document,
                            ' which ReadDwgFile fills from the file with FileShare.Read and no
                            ' password. The Using disposes the side database after each file, so
                            ' only the values copied into SrcRec survive.
                            Using ExtDbs As New Database(False, True)
                                ExtDbs.ReadDwgFile(DwgPat, FileShare.Read, False, Nothing)
                                ' The transaction is never committed; disposing it ends it without
                                ' keeping changes.
                                Using Trans As Transaction = ExtDbs.TransactionManager.StartTransaction
                                    ' The host points at the side database while its values are
                                    ' read. USrDbs was captured first so the active drawing's
                                    ' database can be put back before the file is closed.
                                    HostApplicationServices.WorkingDatabase = ExtDbs
                                    Try

                                    SrcRec.DwgNam = ExtDbs.Filename
                                    ' FingerprintGuid arrives in braces; only the bare GUID text
                                    ' is stored.
                                    SrcRec.DwgSig = ExtDbs.FingerprintGuid.Replace("{", "").Replace("}", "")
                                    SrcRec.PrvBmp = ExtDbs.ThumbnailBitmap
                                    ' Both corners are copied as read. The drawing and KML outputs
                                    ' check them with SupExtPoint3d.IsValid before use, while CSV
                                    ' and the report write them unchecked.
                                    SrcRec.MinPnt = ExtDbs.Extmin
                                    SrcRec.MaxPnt = ExtDbs.Extmax


                                    ' The xrecord's first value is a format tag and its second a
                                    ' coordinate system. Tag 2.0A stores an integer EPSG code that
                                    ' Project.FindAliasFromEpsg turns into an alias, tag 7.0
                                    ' stores the alias itself, and any other tag leaves CrdSys
                                    ' unset.
                                    Dim XdGrp As ResultBuffer = XRecordGet(ExtDbs, "MapWorks", "ProjCode")
                                    If Not (XdGrp Is Nothing) Then
                                        If XdGrp.AsArray()(0).Value.ToString = "2.0A" Then '================
                                            Dim EpsCod As Integer = XdGrp.AsArray()(1).Value
                                            SrcRec.CrdSys = Project.FindAliasFromEpsg(EpsCod)
                                        ElseIf XdGrp.AsArray()(0).Value.ToString = "7.0" Then '============
                                            SrcRec.CrdSys = XdGrp.AsArray()(1).Value
                                        End If
                                    End If

                                    Dim DwgSmr As New DatabaseSummaryInfoBuilder(ExtDbs.SummaryInfo)
                                    If Not DwgSmr Is Nothing Then
                                        ' The eight standard fields are always added first, under
                                        ' fixed keys ending in a colon.
                                        SrcRec.PrpDat = New Dictionary(Of String, String)
                                        SrcRec.PrpDat.Add("Title:", DwgSmr.Title)
                                        SrcRec.PrpDat.Add("Subject:", DwgSmr.Subject)
                                        SrcRec.PrpDat.Add("Author:", DwgSmr.Author)
                                        SrcRec.PrpDat.Add("Keywords:", DwgSmr.Keywords)
                                        SrcRec.PrpDat.Add("Comments:", DwgSmr.Comments)
                                        SrcRec.PrpDat.Add("LastSavedBy:", DwgSmr.LastSavedBy)
                                        SrcRec.PrpDat.Add("RevisionNumber:", DwgSmr.RevisionNumber)
                                        SrcRec.PrpDat.Add("HyperlinkBase:", DwgSmr.HyperlinkBase)

                                        ' Custom properties get a colon appended to their key. One
                                        ' whose key matches an existing entry is dropped, e.g. a
                                        ' custom property named Title becomes Title:, which is
                                        ' already present, so Add is never called with a duplicate
                                        ' key.
                                        Dim CusDat As IDictionary = DwgSmr.CustomPropertyTable
                                        For Each CusEnt As DictionaryEntry In CusDat
                                            If Not SrcRec.PrpDat.ContainsKey(CusEnt.Key & ":") Then SrcRec.PrpDat.Add(CusEnt.Key & ":", CusEnt.Value)
                                        Next
                                    End If

                                    Finally
                                        HostApplicationServices.WorkingDatabase = USrDbs
                                    End Try
                                End Using
                            End Using
                            ' The Finally above has already returned the working database to the
                            ' active drawing before the side database was disposed.
                            HostApplicationServices.WorkingDatabase = USrDbs
                            ' Records are added in PrjDwg order, which is the order every output
                            ' below writes them.
                            DbsRec.Add(SrcRec)

                        Else
                            ' Skipped files are only echoed; they add no record and set no ErrMsg,
                            ' so a run where every file is skipped ends in the No Points Collected
                            ' box.
                            EchoString(ActEdt, "DS> " & SrcFil, True)

                        End If

                    Next
                    EchoString(ActEdt, "DS> Processed Total of (" & PrjDwg.Count & ") Files", True)

                    '-------------------------------------------------------------------
                    If DbsRec.Count > 0 Then
                        ' Only the first checked target in the order CSV, drawing, KML, report is
                        ' written. The CSV uses Encoding.Default, quotes Name and CrdSys through
                        ' InQuotes, and writes northing, easting, elevation for each corner to
                        ' match the header.
                        If TarCsv.Checked Then '==========================================================================
                            Using Dcf As New StreamWriter(TarFil.Text, False, System.Text.Encoding.Default)
                                Dcf.WriteLine("Name,CrdSys,MinNor,MinEas,MinElv,MaxNor,MaxEas,MaxElv,Properties")

                                Dim DatRow As String

                                For Each DatRec As DataRecord In DbsRec
                                    DatRow = ""
                                    DatRow &= InQuotes(DatRec.DwgNam, """") & ","
                                    DatRow &= InQuotes(DatRec.CrdSys, """") & ","

                                    DatRow &= DatRec.MinPnt.Y & ","
                                    DatRow &= DatRec.MinPnt.X & ","
                                    DatRow &= DatRec.MinPnt.Z & ","

                                    DatRow &= DatRec.MaxPnt.Y & ","
                                    DatRow &= DatRec.MaxPnt.X & ","
                                    DatRow &= DatRec.MaxPnt.Z & ","

                                    ' All properties go into one quoted last field, each as key,
                                    ' space, value and a trailing space, with inner quotes
                                    ' doubled, e.g. Title: with value A "B" adds Title: A ""B"" to
                                    ' the field.
                                    DatRow &= """"
                                    If Not (DatRec.PrpDat Is Nothing) Then
                                        For Each KvpVal As KeyValuePair(Of String, String) In DatRec.PrpDat
                                            DatRow &= Replace(KvpVal.Key & " " & KvpVal.Value, """", """""") & " "
                                        Next
                                    End If
                                    DatRow &= """"

                                    Dcf.WriteLine(DatRow)

                                Next
                                Dcf.Close()
                            End Using
                            EchoString(ActEdt, "DS> Total of (" & DbsRec.Count.ToString & ") records written to file.", True)

                        ElseIf TarDwg.Checked Then '==================================================================

                            ' Writes into ActDbs inside one transaction committed after all
                            ' records, so an exception before Commit leaves model space as it was.
                            Using DcfTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                                Dim DcfMdlSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

                                For Each DatRec As DataRecord In DbsRec
                                    ' Records without valid extents get neither outline nor label
                                    ' here.
                                    If SupExtPoint3d.IsValid(DatRec.MinPnt) AndAlso SupExtPoint3d.IsValid(DatRec.MaxPnt) Then
                                        Dim ExtBnd As New Extents3d(DatRec.MinPnt, DatRec.MaxPnt)
                                        ' The source and active coordinate system codes are
                                        ' compared case-insensitively. The outline is reprojected
                                        ' only when the source has a code and they differ;
                                        ' otherwise the extents are used as read.
                                        If IsValid(DatRec.CrdSys) AndAlso Not DatRec.CrdSys.ToUpper.Equals(DwgSys.ToUpper) Then
                                            ExtBnd = Project.TransformExtents(DatRec.CrdSys, DwgSys, ExtBnd)
                                        End If
                                        ' The corner points from Points2D become a closed
                                        ' lightweight polyline. Because the label is centred on
                                        ' that outline, after reprojection it follows the
                                        ' transformed outline while its text still shows the
                                        ' coordinates as read from the source drawing.
                                        Dim LstPnt As List(Of Point3d) = ExtBnd.Points2D
                                        Dim PlyRng As Polyline = DcfMdlSpc.AddLwPolyline(LstPnt, Nothing)
                                        PlyRng.Closed = True

                                        Dim MText As String = ""
                                        ' Backslashes in the path become forward slashes because a
                                        ' backslash begins an MText format code, and \P ends each
                                        ' line, e.g. C:\Jobs\a.dwg is shown as C:/Jobs/a.dwg.
                                        MText &= "Name: " & DatRec.DwgNam.Replace("\", "/") & "\P"
                                        MText &= "CrdSys: " & DatRec.CrdSys & "\P"

                                        MText &= "MinNorth: " & DatRec.MinPnt.Y & "\P"
                                        MText &= "MinEast: " & DatRec.MinPnt.X & "\P"
                                        MText &= "MinElev: " & DatRec.MinPnt.Z & "\P"

                                        MText &= "MaxNorth: " & DatRec.MaxPnt.Y & "\P"
                                        MText &= "MaxEast: " & DatRec.MaxPnt.X & "\P"
                                        MText &= "MaxElev: " & DatRec.MaxPnt.Z & "\P"

                                        If Not (DatRec.PrpDat Is Nothing) Then
                                            For Each KvpVal As KeyValuePair(Of String, String) In DatRec.PrpDat
                                                MText &= KvpVal.Key & " " & KvpVal.Value & "\P"
                                            Next
                                        End If

                                        ' AttachmentPoint.MiddleCenter places the middle of the
                                        ' text block on the centre of the outline's
                                        ' GeometricExtents.
                                        DcfMdlSpc.AddMtext(PlyRng.GeometricExtents.Center, 0, AttachmentPoint.MiddleCenter, MText)

                                    End If
                                Next

                                DcfTrn.Commit()
                            End Using

                        ElseIf TarKml.Checked Then '==================================================================

                            ' The KML is built in memory and written only at the end, so no file
                            ' is produced if a transform throws midway. The document name is the
                            ' output file name with & replaced by -, since a bare & is not allowed
                            ' in XML text.
                            Dim Kml As New System.Text.StringBuilder(100000)

                            Kml.AppendLine("<?xml version='1.0' encoding='UTF-8'?>")
                            Kml.AppendLine("<kml xmlns='http://earth.google.com/kml/2.2'>")
                            Kml.AppendLine(StrDup(1, vbTab) & "<Document>")
                            Kml.AppendLine(StrDup(2, vbTab) & "<name>" & Path.GetFileNameWithoutExtension(TarFil.Text).Replace("&", "-") & "</name>")

                            ' One shared pushpin style is defined once and referenced by each
                            ' point placemark through #s_ylw-pushpin.
                            Kml.AppendLine(StrDup(2, vbTab) & "<Style id='s_ylw-pushpin'>")
                            Kml.AppendLine(StrDup(3, vbTab) & "<IconStyle>")
                            Kml.AppendLine(StrDup(4, vbTab) & "<scale>1.0</scale>")
                            Kml.AppendLine(StrDup(4, vbTab) & "<Icon>")
                            Kml.AppendLine(StrDup(5, vbTab) & "<href>http://maps.google.com/mapfiles/kml/pushpin/ylw-pushpin.png</href>")
                            Kml.AppendLine(StrDup(4, vbTab) & "</Icon>")
                            Kml.AppendLine(StrDup(3, vbTab) & "</IconStyle>")
                            Kml.AppendLine(StrDup(2, vbTab) & "</Style>")


                            Dim PntLL84 As Point3d, ExtLL84 As Extents3d, LstLL84 As List(Of Point3d)
                            For Each DatRec As DataRecord In DbsRec
                                ' Only records with a coordinate system code and valid extents are
                                ' written, since both are needed for the transforms to LL84; each
                                ' gets a folder holding an outline placemark and a point
                                ' placemark.
                                If IsValid(DatRec.CrdSys) AndAlso SupExtPoint3d.IsValid(DatRec.MinPnt) AndAlso SupExtPoint3d.IsValid(DatRec.MaxPnt) Then

                                    Kml.AppendLine(StrDup(2, vbTab) & "<Folder>")
                                    Kml.AppendLine(StrDup(3, vbTab) & "<name>" & DatRec.DwgSig & "</name>")

                                    ' The point is taken from the source corners by HalfWayTo
                                    ' before any transform, then transformed to LL84 on its own.
                                    PntLL84 = SupExtPoint3d.HalfWayTo(DatRec.MinPnt, DatRec.MaxPnt)
                                    PntLL84 = Project.TransformPoint(DatRec.CrdSys, "LL84", PntLL84)

                                    Dim ExtLoc As New Extents3d(DatRec.MinPnt, DatRec.MaxPnt)
                                    ' The whole extents are transformed too, and the first corner
                                    ' is appended so the LinearRing ends where it began, as KML
                                    ' rings must; a list of n corners becomes n+1 coordinates.
                                    ExtLL84 = Project.TransformExtents(DatRec.CrdSys, "LL84", ExtLoc)
                                    LstLL84 = ExtLL84.Points2D
                                    LstLL84.Add(LstLL84(0))

                                    Kml.AppendLine(StrDup(3, vbTab) & "<Placemark>")
                                    Kml.AppendLine(StrDup(4, vbTab) & "<Polygon>")
                                    Kml.AppendLine(StrDup(5, vbTab) & "<name>" & DatRec.DwgSig.Replace("-", "") & "</name>")
                                    Kml.AppendLine(StrDup(5, vbTab) & "<altitudeMode>clampToGround</altitudeMode>")
                                    Kml.AppendLine(StrDup(5, vbTab) & "<outerBoundaryIs>")
                                    Kml.AppendLine(StrDup(6, vbTab) & "<LinearRing>")
                                    Kml.AppendLine(StrDup(7, vbTab) & "<coordinates>")
                                    For En0 As Int32 = 0 To LstLL84.Count - 1
                                        ' Each coordinate is written X, Y, Z, matching the
                                        ' longitude and latitude labels used for X and Y in the
                                        ' balloon below.
                                        Kml.AppendLine(StrDup(8, vbTab) & LstLL84(En0).X.ToString & "," & LstLL84(En0).Y.ToString & "," & FormatSig(LstLL84(En0).Z, 16))
                                    Next
                                    Kml.AppendLine(StrDup(7, vbTab) & "</coordinates>")
                                    Kml.AppendLine(StrDup(6, vbTab) & "</LinearRing>")
                                    Kml.AppendLine(StrDup(5, vbTab) & "</outerBoundaryIs>")
                                    Kml.AppendLine(StrDup(4, vbTab) & "</Polygon>")
                                    Kml.AppendLine(StrDup(4, vbTab) & "<Style>")
                                    Kml.AppendLine(StrDup(5, vbTab) & "<LineStyle>")
                                    Kml.AppendLine(StrDup(6, vbTab) & "<color>ff00ffff</color>") '<<<<< BB GGRR <<<<
                                    Kml.AppendLine(StrDup(6, vbTab) & "<width>2</width>")
                                    Kml.AppendLine(StrDup(5, vbTab) & "</LineStyle>")
                                    Kml.AppendLine(StrDup(5, vbTab) & "<PolyStyle>")
                                    Kml.AppendLine(StrDup(6, vbTab) & "<color>4c00ffff</color>") '<<<<< AA BBGGRR <<<<
                                    Kml.AppendLine(StrDup(5, vbTab) & "</PolyStyle>")
                                    Kml.AppendLine(StrDup(4, vbTab) & "</Style>")
                                    Kml.AppendLine(StrDup(3, vbTab) & "</Placemark>")

                                    '============================================================================================ Point
                                    Kml.AppendLine(StrDup(3, vbTab) & "<Placemark>")
                                    ' The placemark name is the file name alone, escaped for XML,
                                    ' while the balloon is an HTML table inside CDATA so its
                                    ' markup needs no escaping.
                                    Kml.AppendLine(StrDup(4, vbTab) & "<name>" & System.Security.SecurityElement.Escape(Path.GetFileNameWithoutExtension(DatRec.DwgNam)) & "</name>")
                                    Kml.Append(StrDup(4, vbTab) & "<description><![CDATA[<table>")
                                    If (Not DatRec.PrvBmp Is Nothing) Then
                                        ' The thumbnail is inlined as a base64 PNG data URI, so
                                        ' the KML needs no separate image file.
                                        Kml.Append("<td colspan='2'><img src='data:image/png;base64," & DotNetSupp.GenImage.ToBase64(DatRec.PrvBmp) & "'></td>")
                                    End If
                                    Kml.Append("<tr><td colspan='2' align='center'><b><a href='file:///" & DatRec.DwgNam & "'>" & DatRec.DwgNam & "</a></b></td></tr>")
                                    Kml.Append("<tr><td align='right'>Min&nbsp;Northing:</td><td><b>" & DatRec.MinPnt.Y.ToString & "</b></td></tr>")
                                    Kml.Append("<tr><td align='right'>Min&nbsp;Easting:</td><td><b>" & DatRec.MinPnt.X.ToString & "</b></td></tr>")
                                    Kml.Append("<tr><td align='right'>Min&nbsp;Elevation:</td><td><b>" & DatRec.MinPnt.Z.ToString & "</b></td></tr>")
                                    Kml.Append("<tr><td align='right'>Max&nbsp;Northing:</td><td><b>" & DatRec.MaxPnt.Y.ToString & "</b></td></tr>")
                                    Kml.Append("<tr><td align='right'>Max&nbsp;Easting:</td><td><b>" & DatRec.MaxPnt.X.ToString & "</b></td></tr>")
                                    Kml.Append("<tr><td align='right'>Max&nbsp;Elevation:</td><td><b>" & DatRec.MaxPnt.Z.ToString & "</b></td></tr>")
                                    ' Hemisphere letters follow the sign of the transformed
                                    ' centre, e.g. a Y of -33.5 gets S; exactly zero also gets S
                                    ' or W because the test is strictly greater than zero.
                                    Kml.Append("<tr><td align='right'>Latitude:</td><td><b>" & FmtDmsAng(PntLL84.Y, 2) & IIf(PntLL84.Y > 0, " N", " S") & "</b></td></tr>")
                                    Kml.Append("<tr><td align='right'>Longitude:</td><td><b>" & FmtDmsAng(PntLL84.X, 2) & IIf(PntLL84.X > 0, " E", " W") & "</b></td></tr>")
                                    If Not (DatRec.PrpDat Is Nothing) Then
                                        ' A rule row separates the coordinates from the property
                                        ' rows that follow.
                                        Kml.Append("<tr><td><hr></td><td><hr></td></tr>")
                                        For Each KvpVal As KeyValuePair(Of String, String) In DatRec.PrpDat
                                            Dim PrpDat As String = "<tr><td nowrap align='right'>" & KvpVal.Key & "</td><td><b>" & KvpVal.Value & "</b></td></tr>"
                                            Kml.Append(PrpDat)
                                        Next
                                    End If
                                    Kml.Append("</table>]]></description>" & vbNewLine)
                                    Kml.AppendLine(StrDup(4, vbTab) & "<styleUrl>")
                                    Kml.AppendLine(StrDup(5, vbTab) & "#s_ylw-pushpin")
                                    Kml.AppendLine(StrDup(4, vbTab) & "</styleUrl>")
                                    Kml.AppendLine(StrDup(4, vbTab) & "<Point>")
                                    Kml.AppendLine(StrDup(5, vbTab) & "<coordinates>")
                                    Kml.AppendLine(StrDup(6, vbTab) & ToStringXY(PntLL84, ""))
                                    Kml.AppendLine(StrDup(5, vbTab) & "</coordinates>")
                                    Kml.AppendLine(StrDup(4, vbTab) & "</Point>")
                                    Kml.AppendLine(StrDup(3, vbTab) & "</Placemark>")

                                    '============================================================================================ Point
                                    Kml.AppendLine(StrDup(2, vbTab) & "</Folder>")

                                End If
                            Next

                            Kml.AppendLine(StrDup(1, vbTab) & "</Document>")
                            Kml.AppendLine("</kml>")
                            ' UTF8Encoding(False) writes no byte order mark, in line with the
                            ' UTF-8 declaration at the top of the text.
                            Using Kmf As New StreamWriter(TarFil.Text, False, New System.Text.UTF8Encoding(False))
                                Kmf.Write(Kml.ToString)
                                Kmf.Close()
                            End Using


                        ElseIf TarRep.Checked Then '==================================================================
                            ' A WebBrowser control hosts the report: ReportGenerate receives the
                            ' title, a header holding the current date and time, and a table with
                            ' one row per record, then SaveAsFile writes it to TarFil. The browser
                            ' is disposed when the Using ends.
                            Using WebBrowse As New WebBrowser

                                Dim RepTitl As String = "Drawing Harvest Report"

                                Dim RepHead As New Dictionary(Of String, String)
                                RepHead.Add("Date/Time:", Format(Now, "Long Date") & "  " & Format(Now, "Long Time"))

                                Dim RepData As New System.Data.DataTable
                                RepData.TableName = "Points"

                                ' Columns follow the CSV layout, and the DatRow indexes below must
                                ' stay in this order.
                                RepData.Columns.Add("Name", GetType(String))
                                RepData.Columns.Add("CrdSys", GetType(String))
                                RepData.Columns.Add("MinNorth", GetType(Double))
                                RepData.Columns.Add("MinEast", GetType(Double))
                                RepData.Columns.Add("MinElev", GetType(Double))
                                RepData.Columns.Add("MaxNorth", GetType(Double))
                                RepData.Columns.Add("MaxEast", GetType(Double))
                                RepData.Columns.Add("MaxElev", GetType(Double))
                                RepData.Columns.Add("Properties", GetType(String))

                                For Each DatRec As DataRecord In DbsRec
                                    Dim DatRow As System.Data.DataRow = RepData.Rows.Add()
                                    DatRow(0) = DatRec.DwgNam
                                    DatRow(1) = DatRec.CrdSys

                                    DatRow(2) = DatRec.MinPnt.Y
                                    DatRow(3) = DatRec.MinPnt.X
                                    DatRow(4) = DatRec.MinPnt.Z

                                    DatRow(5) = DatRec.MaxPnt.Y
                                    DatRow(6) = DatRec.MaxPnt.X
                                    DatRow(7) = DatRec.MaxPnt.Z

                                    Dim PrpDat As String = ""
                                    If Not (DatRec.PrpDat Is Nothing) Then
                                        For Each KvpVal As KeyValuePair(Of String, String) In DatRec.PrpDat
                                            ' Properties are joined with <br> tags in the single
                                            ' Properties column.
                                            PrpDat &= KvpVal.Key & " " & KvpVal.Value & "<br>"
                                        Next
                                    End If
                                    DatRow(8) = PrpDat

                                Next

                                ' No substitutions are supplied to ReportGenerate.
                                Dim RepSbst As New Dictionary(Of String, String)
                                ReportGenerate(WebBrowse, RepTitl, RepHead, RepData, RepSbst)
                                SaveAsFile(WebBrowse, TarFil.Text)

                            End Using
                            EchoString(ActEdt, "DS> Total of (" & DbsRec.Count.ToString & ") records written to file.", True)

                        End If

                        ' A file target is opened only if a file now exists at TarFil.
                        If TarRun.Checked AndAlso Not TarDwg.Checked AndAlso IO.File.Exists(TarFil.Text) Then
                            ' Process.Start with a file path opens it with the program associated
                            ' with its extension.
                            System.Diagnostics.Process.Start(TarFil.Text)
                        End If

                        ' The form closes after any write, which also runs MainForm_FormClosing
                        ' and saves the settings.
                        Me.Close()
                        '-------------------------------------------------------------------

                    Else
                        MsgBox("No Points Collected", MsgBoxStyle.Exclamation, Me.Text)
                    End If

                Else
                    ' Reached when the chosen source yielded no paths, e.g. a folder tree holding
                    ' no .dwg files.
                    ErrMsg = "No Qualifying Files Found"
                End If

            End If

            '===================================================================
            'No reason to go further on an error message
            If IsValid(ErrMsg) Then
                MsgBox(ErrMsg, MsgBoxStyle.Exclamation, Me.Text)
            End If

        Else
            '===================================================================
            'Caught after Filter Kit ... no reason to go further
            MsgBox("No Output File", MsgBoxStyle.Exclamation, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Closing here also saves the check boxes through MainForm_FormClosing.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        '================================================================================
        Me.Close()
    End Sub
    ''' <summary>
    ''' The filter is built by ExtFilters from a drawing entry plus PointSupport.PntImportFilters.
    ''' On OK the list is replaced, not appended to; Cancel leaves it unchanged.
    ''' </summary>
    Private Sub FilSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilSel.Click
        '================================================================================
        'Obtain a list of drawing/point files and display them in the listbox (not TOO difficult)
        Using GetDlg As New OpenFileDialog
            Dim ExtLst As New List(Of String)
            ExtLst.Add("CAD Drawings (*.dwg)")
            ExtLst.AddRange(PointSupport.PntImportFilters.ToArray)

            GetDlg.Filter = ExtFilters(ExtLst)
            GetDlg.Title = "Select Data Files"

            GetDlg.Multiselect = True
            If GetDlg.ShowDialog = DialogResult.OK Then
                FilLst.Items.Clear()
                For Each LscFil As String In GetDlg.FileNames
                    FilLst.Items.Add(LscFil)
                Next
            End If

        End Using

    End Sub
    ''' <summary>
    ''' The filter follows the first checked file target. With only TarDwg checked none is set, but
    ''' TargetCheckChange disables this button in that case.
    ''' </summary>
    Private Sub TarSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarSel.Click
        '================================================================================
        'Use file explorer to select the growth file
        Using SetDlg As New SaveFileDialog
            If TarCsv.Checked Then
                SetDlg.Filter = "Comma Separated Values File (*.csv)|*.csv"
            ElseIf TarKml.Checked Then
                SetDlg.Filter = "Keyhole Markup Language File (*.kml)|*.kml"
            ElseIf TarRep.Checked Then
                SetDlg.Filter = "Hypertext Markup Language File (*.htm)|*.htm"
            End If

            SetDlg.Title = "Designate Output File"

            If SetDlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                TarFil.Text = SetDlg.FileName
            End If

        End Using

    End Sub
    ''' <summary>
    ''' RootFolder is set to MyComputer so the tree spans all drives, and SelectedPath is preset
    ''' from FolNam with a trailing backslash; a cancelled dialog leaves FolNam unchanged.
    ''' </summary>
    Private Sub TopSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolSel.Click
        '================================================================================
        'Use folder explorer to identify the files to supersede
        Using FbsDlg As New FolderBrowserDialog
            FbsDlg.Description = "Top Folder"
            FbsDlg.ShowNewFolderButton = False

            If IsValid(FolNam.Text) Then
                FbsDlg.RootFolder = Environment.SpecialFolder.MyComputer
                FbsDlg.SelectedPath = FolNam.Text & "\"
            End If

            If FbsDlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then FolNam.Text = FbsDlg.SelectedPath
        End Using

    End Sub
    ''' <summary>
    ''' Handles all four target boxes and is also called directly from MainForm_Load. The drawing
    ''' target writes into the active drawing, so the file name, browse button and open-after-run
    ''' box are disabled while it is checked. For a file target an existing path gets its extension
    ''' swapped, e.g. C:\out\jobs.csv becomes C:\out\jobs.kml when KML is picked.
    ''' </summary>
    Private Sub TargetCheckChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles TarDwg.CheckedChanged, TarKml.CheckedChanged, TarCsv.CheckedChanged, TarRep.CheckedChanged
        '============================================================================
        TarLbl.Enabled = Not TarDwg.Checked
        TarFil.Enabled = Not TarDwg.Checked
        TarSel.Enabled = Not TarDwg.Checked
        TarRun.Enabled = Not TarDwg.Checked

        If Not TarDwg.Checked AndAlso IsValid(TarFil.Text) Then
            Dim OutExt As String = ""
            If TarCsv.Checked Then
                OutExt = ".csv"
            ElseIf TarKml.Checked Then
                OutExt = ".kml"
            ElseIf TarRep.Checked Then
                OutExt = ".htm"
            End If

            TarFil.Text = Path.ChangeExtension(TarFil.Text, OutExt)
        End If

    End Sub
    ''' <summary>
    ''' Enables only the controls for the chosen source, the list and its picker for files or the
    ''' folder name and its browse button for a folder; Accept_Click reads the same two boxes to
    ''' decide which one supplies paths.
    ''' </summary>
    Private Sub SrcOpt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptFil.CheckedChanged, OptFol.CheckedChanged
        '============================================================================
        'Change names without changing names
        FilLst.Enabled = OptFil.Checked
        FilSel.Enabled = OptFil.Checked
        FolNam.Enabled = OptFol.Checked
        FolSel.Enabled = OptFol.Checked

    End Sub
End Class
