Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' The jobs that read the support files shipped in the data folder (Data beside TorneTix.dll):
''' label and marker blocks, table templates and the map-image server list; and the projection
''' keyword list (Projections.dat beside TorneTix.dll).
''' </summary>
Public Class SupportDataJobsTests

    ''' <summary>
    ''' xUnit builds a fresh instance for each test, so every test starts with the data folder
    ''' pointed at the Data folder beside the assembly that holds AppStartup, which is where the
    ''' label blocks, templates and server list are read from.
    ''' </summary>
    Public Sub New()
        ' The data folder setting as the program defaults it (the stand-in registry may hold another).
        MapDefault.GenDatFol = Path.Combine(Path.GetDirectoryName(GetType(AppStartup).Assembly.Location), "Data")
    End Sub

    ''' <summary>The inserts of a block in model space, in the order they were added.</summary>
    Private Shared Function Inserts(name As String) As List(Of BlockReference)
        ' Matching is on the exact block name, so each call gathers only one kind of label or
        ' marker, and an empty list means nothing of that name was inserted.
        Return CivEntities().OfType(Of BlockReference)().Where(Function(b) b.Name = name).ToList()
    End Function

    <Fact>
    Public Sub SurSptAnnMarksEachPickedSpotWithTheSurfaceElevation()
        SdPlaneTin("Plane")
        ' The trailing answers are the picks, given in turn: two spots, then an empty answer that
        ' ends the picking.
        SdShown(Sub() AcApp.ShowModalDialog(New SurSpotAnno),
                Sub(f)
                    Find(Of RadioButton)(f, "GenSpt").Checked = True
                    Find(Of RadioButton)(f, "MthRnd").Checked = True
                    Find(Of Button)(f, "PikRnd").PerformClick()
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub, {"10,10", "30,20", ""})
        Dim Spt As List(Of BlockReference) = Inserts("SurSptElv")
        ' z = 100 + 0.1x + 0.05y, written with two places; the marks sit on the surface.
        Assert.Equal({"10,10,101.5", "30,20,104"}, Spt.Select(Function(b) b.Position.X & "," & b.Position.Y & "," & Math.Round(b.Position.Z, 6)))
        ' The attribute keeps two places, so the first spot's 100 + 0.1·10 + 0.05·10 = 101.5 is
        ' written as "101.50".
        Assert.Equal({"ZVALUE=101.50"}, CivAttributes(Spt(0)))
        Assert.Equal("SPOTELEV", Spt(0).Layer)
    End Sub

    <Fact>
    Public Sub SurSptAnnReplacingOldMarksPassesOverOtherTaggedObjects()
        SdPlaneTin("Plane")
        ' A line carrying the update tag that the label jobs write.
        Dim Lin As New Line(New Point3d(0, 0, 0), New Point3d(10, 0, 0))
        ' The line is added before it is tagged, so its ObjectId is valid inside the transaction
        ' that writes the XData.
        SdAdd(Lin)
        PtTrans(Sub()
                    ' AutoCAD rejects XData whose application name is not in the RegApp table, so
                    ' the name is registered first; code 1001 carries that name and 1000 the tag
                    ' string "LL1".
                    SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, "DSMW_UPDATE")
                    Dim Ent As Entity = Lin.ObjectId.GetObject(OpenMode.ForWrite)
                    Ent.XData = New ResultBuffer(New TypedValue(1001, "DSMW_UPDATE"), New TypedValue(1000, "LL1"))
                End Sub)
        SdShown(Sub() AcApp.ShowModalDialog(New SurSpotAnno),
                Sub(f)
                    Find(Of RadioButton)(f, "GenSpt").Checked = True
                    ' DelOld asks the job to clear earlier marks, and the line carries the same
                    ' application tag, so the test checks that the clearing removes only spot
                    ' marks.
                    Find(Of CheckBox)(f, "DelOld").Checked = True
                    Find(Of RadioButton)(f, "MthRnd").Checked = True
                    Find(Of Button)(f, "PikRnd").PerformClick()
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub, {"10,10", ""})
        ' Exactly one new mark exists after the run, and the tagged line below still stands.
        Assert.Single(Inserts("SurSptElv"))
        Assert.Single(CivEntities().OfType(Of Line)())
    End Sub

    <Fact>
    Public Sub SurSptAnnCancelClearsTheMarkersOfThePickedSpots()
        SdPlaneTin("Plane")
        Dim Edt As Autodesk.AutoCAD.EditorInput.Editor = AcApp.DocumentManager.MdiActiveDocument.Editor
        ' Marked holds the count of drawn vectors taken between the pick and Cancel; a non-zero
        ' count shows the pick drew a marker, so the empty list afterwards comes from Cancel
        ' clearing it.
        Dim Marked As Integer = 0
        SdShown(Sub() AcApp.ShowModalDialog(New SurSpotAnno),
                Sub(f)
                    Find(Of RadioButton)(f, "MthRnd").Checked = True
                    Find(Of Button)(f, "PikRnd").PerformClick()
                    Marked = Edt.DrawnVectors.Count
                    Find(Of Button)(f, "Cancel").PerformClick()
                End Sub, {"10,10", ""})
        Assert.NotEqual(0, Marked)
        Assert.Empty(Edt.DrawnVectors)
        Assert.Empty(Inserts("SurSptElv"))
    End Sub

    <Fact>
    Public Sub AliStaCenMarksTheStationsAndLabelsTheEnds()
        NewDrawing()
        CivAlign("CL", 1000, 0, 0, 200, 0)
        SdShown(Sub() AcApp.ShowModalDialog(New AliStation),
                Sub(f)
                    ' With majors every 100 and minors every 50 along an alignment from x = 0 to x
                    ' = 200, labelled 10+00 to 12+00 at its ends, the only interior major is at x
                    ' = 100.
                    Find(Of TextBox)(f, "MajInt").Text = "100"
                    Find(Of TextBox)(f, "MinInt").Text = "50"
                    Find(Of RadioButton)(f, "CenAli").Checked = True
                    Find(Of CheckBox)(f, "LabBen").Checked = True
                    Find(Of CheckBox)(f, "LabPct").Checked = False
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub)
        ' Majors at 10+00, 11+00, 12+00 split into MAJOR and MINOR; minors between.
        Dim Maj As BlockReference = Inserts("AliMajCen").Single(Function(b) Math.Abs(b.Position.X - 100) < 0.000001)
        ' The station 11+00 splits into the hundreds "11" and the remainder "00", one per
        ' attribute.
        Assert.Equal({"MAJOR=11", "MINOR=00"}, CivAttributes(Maj))
        ' Minors fall at 50 and 150, the multiples of 50 that are not majors.
        Assert.Equal({50.0, 150.0}, Inserts("AliMinMrk").Select(Function(b) Math.Round(b.Position.X, 6)))
        ' Begin and end labelled from their templates.
        Assert.Equal({"STATION=BP:10+00.00", "STATION=EP:12+00.00"}, Inserts("AliStaLin").SelectMany(Function(b) CivAttributes(b)))
    End Sub

    <Fact>
    Public Sub SurSptAnnSlopeArrowsPointDownhillWithTheGrade()
        SdPlaneTin("Plane")
        SdShown(Sub() AcApp.ShowModalDialog(New SurSpotAnno),
                Sub(f)
                    Find(Of RadioButton)(f, "GenSlp").Checked = True
                    Find(Of RadioButton)(f, "MthRnd").Checked = True
                    Find(Of Button)(f, "PikRnd").PerformClick()
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub, {"20,20", ""})
        ' Single also checks that one pick made exactly one arrow.
        Dim Arr As BlockReference = Inserts("SurSlpArr").Single()
        ' The steepest fall of the plane (-0.1, -0.05) is sampled every 3 degrees: -11.2%.
        Assert.Equal({"LABEL=-11.2%"}, CivAttributes(Arr))
    End Sub

    <Fact>
    Public Sub LabDirTwoLabelsTheTwoPickedPointsWithBearingAndDistance()
        NewDrawing()
        ' From (0,0) to (30,40) the run is 30 east and 40 north, so the distance is 50, the label
        ' sits at the midpoint (15,20) and the bearing opens with N.
        Behind(AddressOf MapLabels.DirDisTwo, "0,0", "30,40", "")
        Dim Lab As BlockReference = Inserts("LabLinBlk").Single()
        Assert.Equal(New Point3d(15, 20, 0), Lab.Position)
        Assert.Equal("DD1", CivXdata(Lab, "DSMW_UPDATE")(1))
        Dim Txt As List(Of String) = CivAttributes(Lab)
        ' Attributes come back as TAG=value strings; the bottom line holds the distance with two
        ' places.
        Assert.Equal("BOTLINE=50.00", Txt(1))
        Assert.StartsWith("TOPLINE=N", Txt(0))
    End Sub

    <Fact>
    Public Sub LabLinObjLabelsLongSidesAndTagsShortOnes()
        NewDrawing()
        ' A closed 100 by 4 rectangle: the two 100-long sides get full labels at their midpoints
        ' (50,0) and (50,4), while the two 4-long ends get only tags L1 and L2.
        Pline(True, 0, 0, 100, 0, 100, 4, 0, 4)
        Behind(AddressOf MapLabels.Objects, "all")
        ' The positions are sorted as strings, so the check does not depend on which side was
        ' labelled first.
        Assert.Equal({"50,0", "50,4"}, Inserts("LabLinBlk").Select(Function(b) b.Position.X & "," & b.Position.Y).OrderBy(Function(t) t))
        Assert.Equal({"TAGATT=L1", "TAGATT=L2"}, Inserts("LabTagBlk").SelectMany(Function(b) CivAttributes(b)))
    End Sub

    <Fact>
    Public Sub LabLinTblTabulatesTheTaggedLines()
        NewDrawing()
        CivAdd(New Line(New Point3d(0, 0, 0), New Point3d(0, 10, 0)))
        ' The answers choose Add, pick the line at its midpoint (0,5) and end with an empty pick;
        ' a second run places the table at (20,0).
        Behind(Sub() MapLabels.LineCurveTable("L"), "Add", "0,5", "")
        Behind(Sub() MapLabels.LineCurveTable("L"), "Table", "20,0")
        Dim Tbl As Table = CivEntities().OfType(Of Table)().Single()
        Assert.Equal("LT1", CivXdata(Tbl, "DSMW_UPDATE")(1))
        ' Row 2 is the first data row: a line due north from (0,0) to (0,10) has bearing N
        ' 0°00'00" E and length 10.0000 with four places.
        Assert.Equal({"L1", "N 0°00'00"" E", "10.0000"}, Enumerable.Range(0, 3).Select(Function(c) Tbl.Cells(2, c).TextString))
    End Sub

    <Fact>
    Public Sub LabLinTblRenumbersTheChosenTags()
        NewDrawing()
        CivAdd(New Line(New Point3d(0, 0, 0), New Point3d(0, 10, 0)))
        Behind(Sub() MapLabels.LineCurveTable("L"), "Add", "0,5", "")
        ' "all" selects every tag and "7" is the new number, so the single L1 becomes L7.
        Behind(Sub() MapLabels.LineCurveTable("L"), "Renumber", "all", "7")
        Assert.Equal({"TAGATT=L7"}, Inserts("LabTagBlk").SelectMany(Function(b) CivAttributes(b)))
    End Sub

    <Fact>
    Public Sub LabCrvTblTabulatesTheTaggedCurves()
        NewDrawing()
        CivAdd(New Arc(Point3d.Origin, 10, 0, Math.PI / 2))
        ' The pick (7.0710678, 7.0710678) lies on the radius 10 arc at 45°.
        Behind(Sub() MapLabels.LineCurveTable("C"), "Add", "7.0710678,7.0710678", "")
        Behind(Sub() MapLabels.LineCurveTable("C"), "Table", "20,0")
        Dim Tbl As Table = CivEntities().OfType(Of Table)().Single()
        Assert.Equal({"CURVE", "DELTA", "RADIUS", "LENGTH", "BEARING", "CHORD"}, Enumerable.Range(0, 6).Select(Function(c) Tbl.Cells(1, c).TextString))
        ' Columns 0, 2, 3 and 5 are CURVE, RADIUS, LENGTH and CHORD: for a radius 10 quarter
        ' circle the length is 10·π/2 = 15.7080 and the chord 10·√2 = 14.1421.
        Assert.Equal({"C1", "10.0000", "15.7080", "14.1421"}, {0, 2, 3, 5}.Select(Function(c) Tbl.Cells(2, c).TextString))
    End Sub

    <Fact>
    Public Sub LabCrvOneLabelsThePickedArcThroughTheDynamicBlock()
        NewDrawing()
        CivAdd(New Arc(Point3d.Origin, 10, 0, Math.PI / 2))
        ' The pick (8.6602540, 5) is the point at 30° on the radius 10 arc.
        Behind(AddressOf MapLabels.CrvLabOne, "8.6602540,5")
        Dim Lab As BlockReference = CivEntities().OfType(Of BlockReference)().Single()
        ' The insert keeps the chord it was given and its own copy of the block shows the curve.
        CivNear(14.1421, CDbl(SupExtBlockRef.GetProperties(Lab)("Distance")))
        ' R is the radius, L = 15.71 the arc length and D = 90° the central angle, read back from
        ' the exploded text.
        Assert.Equal("R=10.00L=15.71D=90°00'00""", CurveText(Lab))
    End Sub

    ' The text a curve label shows: one DBText a character, around the curve.
    Private Shared Function CurveText(lab As BlockReference) As String
        Dim Parts As New DBObjectCollection()
        ' Explode leaves the insert in place and fills Parts with the pieces; the DBTexts are
        ' joined in the order the collection returns them.
        lab.Explode(Parts)
        Return String.Concat(Parts.OfType(Of DBText)().Select(Function(t) t.TextString))
    End Function

    <Fact>
    Public Sub LabCrvPikLabelsEachPickedCurveWithItsOwnText()
        NewDrawing()
        ' Two quarter circles about the origin, each picked start, end, then on the curve.
        Behind(AddressOf MapLabels.CrvLabPik, "10,0", "0,10", "7.0710678,7.0710678", "20,0", "0,20", "14.1421356,14.1421356")
        ' The second curve doubles the radius, so its length doubles to 31.42 while the angle
        ' stays 90°.
        Assert.Equal({"R=10.00L=15.71D=90°00'00""", "R=20.00L=31.42D=90°00'00"""}, CivEntities().OfType(Of BlockReference)().Select(AddressOf CurveText))
    End Sub

    <Fact>
    Public Sub LabCrdPntShowsTheInsertedPointsCoordinates()
        NewDrawing()
        ' Easting and northing keep three places, so 1234.5 becomes 1234.500.
        Behind(AddressOf MapLabels.CoordBlock, "1234.5,678.25", "")
        Assert.Equal({"EASTING=1234.500", "NORTHING=678.250"}, CivAttributes(Inserts("LabCrdBlk").Single()))
    End Sub

    <Fact>
    Public Sub PntInqTblListsTheGroupsPointsInTheStandardTemplate()
        NewWithPoints()
        PtAddPoints("TOPO", "1,100,200,10,EP", "2,110,205,11,CL")
        SdShown(Sub() AcApp.ShowModalDialog(New PntInqTable),
                Sub(f)
                    ' The standard template is already selected when the dialog opens.
                    Assert.Equal("PntTblStd", Find(Of ListBox)(f, "TplLst").Text)
                    Find(Of ListBox)(f, "GrpLst").Text = "TOPO"
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub, {"0,0"})
        Dim Tbl As Table = CivEntities().OfType(Of Table)().Single()
        ' Four rows: two heading rows above one row per point.
        Assert.Equal(4, Tbl.Rows.Count)
        ' Row 3 holds the second point; its 205 comes before 110, the reverse of their order in
        ' the point string, following the template's column order.
        Assert.Equal({"2", "205.0000", "110.0000", "11.0000", "CL"}, Enumerable.Range(0, 5).Select(Function(c) Tbl.Cells(3, c).TextString))
    End Sub

    <Fact>
    Public Sub ImgWmsGetOpensWithTheShippedServerListEmpty()
        PrjKit.Drawing("UTM84-15N")
        ' Count starts at -1, so if the callback never ran the check fails rather than passing on
        ' a default zero.
        Dim Count As Integer = -1
        SdShown(Sub() AcApp.ShowModalDialog(New ImgWmsBuild),
                Sub(f)
                    Count = PrjKit.Tool(Of ToolStripComboBox)(f, "WmsSrv").Items.Count
                End Sub)
        Assert.Equal(0, Count)
    End Sub

    <Fact>
    Public Sub PrjStringsResolveToTheSystemsOfTheShippedKeywordList()
        Start()
        ' Projections.dat beside the plug-in scores the words of the projection's name.
        Assert.Equal("TX83-CF", Project.EvaluatePrjString("PROJCS[""NAD_1983_StatePlane_Texas_Central_FIPS_4203_Feet"",GEOGCS[""GCS_North_American_1983"",DATUM[""D_North_American_1983""]],UNIT[""Foot_US"",0.3048006096012192]]"))
        Assert.Equal("LL27", Project.EvaluatePrjString("GEOGCS[""GCS_North_American_1927"",DATUM[""D_North_American_1927"",SPHEROID[""Clarke_1866"",6378206.4,294.9786982]]]"))
        Assert.Equal("", Project.EvaluatePrjString("PROJCS[""Mars_Equidistant"",GEOGCS[""GCS_Mars_2000""]]"))
        ' A projected system on the WGS 1984 datum is not the lat/long system of that datum.
        Assert.Equal("", Project.EvaluatePrjString("PROJCS[""WGS_1984_UTM_Zone_15N"",GEOGCS[""GCS_WGS_1984"",DATUM[""D_WGS_1984""]],UNIT[""Meter"",1.0]]"))
    End Sub
End Class
