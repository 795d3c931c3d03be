Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix

''' <summary>The rules the point jobs rest on: point file formats, point numbering and point groups.</summary>
Public Class PointRulesTests

    ''' <summary>Two points with the fields every format keeps.</summary>
    Private Shared Function Sample() As List(Of SurveyPoint)
        Return New List(Of SurveyPoint) From {
            New SurveyPoint(New Point3d(1000.25, 5000.5, 101.75)) With {.Point = "1", .RawDescription = "IP"},
            New SurveyPoint(New Point3d(1010.5, 5020.125, 99.5)) With {.Point = "2", .RawDescription = "CP"}}
    End Function

    ''' <summary>
    ''' Renders each point as "Point Easting,Northing,Elevation Description", for example "1
    ''' 1000.25,5000.5,101.75 IP" for the first sample point. Comparing these strings checks the
    ''' five basic fields at once and ignores everything else, such as Extended.
    ''' </summary>
    Private Shared Function Text(Pnts As List(Of SurveyPoint)) As String()
        Return Pnts.Select(Function(P) P.Point & " " & P.Easting & "," & P.Northing & "," & P.Elevation & " " & P.RawDescription).ToArray()
    End Function

    ''' <summary>
    ''' Runs once per extension. Each run writes the two sample points and reads them back, so a
    ''' format passes only if it keeps every basic field, fractional digits such as 5020.125
    ''' included.
    ''' </summary>
    <Theory>
    <InlineData("auf")>
    <InlineData("cal")>
    <InlineData("txt")>
    <InlineData("csv")>
    <InlineData("dat")>
    <InlineData("pro")>
    <InlineData("cr5")>
    <InlineData("crd")>
    Public Sub PointFilesReadBackWhatTheyWrite(Ext As String)
        Start()
        Dim Fil As String = PtFile("round." & Ext)
        Assert.True(PointSupport.PntFileWrite(Fil, Sample()))
        Assert.Equal(Text(Sample()), Text(PointSupport.PntFileRead(Fil)))
    End Sub

    <Fact>
    Public Sub XmlAndKmlFilesEscapeThePointNamesAndDescriptions()
        Start()
        Dim Pnts As List(Of SurveyPoint) = Sample()
        ' Ampersand and angle brackets are XML's reserved characters. Only the first point gets
        ' them, so the second point shows what plain text looks like after the round trip.
        Pnts(0).Point = "A&1" : Pnts(0).RawDescription = "<IP> & CP"
        ' Each file parses, and its elements hold the text as given.
        Dim Texts = Function(Ext As String, Tag As String) As String()
                        ' XmlDocument.Load throws on malformed XML. InnerText gives the unescaped
                        ' text, so equality shows that the writer escaped the characters rather
                        ' than dropping or doubling them.
                        Dim Doc As New Xml.XmlDocument, Fil As String = PtFile("esc." & Ext)
                        Assert.True(PointSupport.PntFileWrite(Fil, Pnts))
                        Doc.Load(Fil)
                        Return Doc.GetElementsByTagName(Tag).Cast(Of Xml.XmlNode).Select(Function(N) N.InnerText).ToArray()
                    End Function
        Assert.Equal({"A&1", "2"}, Texts("xml", "Name"))
        Assert.Equal({"<IP> & CP", "CP"}, Texts("xml", "Description"))
        ' The expected KML names begin with "esc", the file's base name, ahead of the two point
        ' names.
        Assert.Equal({"esc", "A&1", "2"}, Texts("kml", "name"))
    End Sub

    <Fact>
    Public Sub TextFilesFollowTheColumnOrderSetAndSkipLinesWithoutCoordinates()
        Start()
        ' The middle line has empty easting and northing, so the read must drop it. Only points 7
        ' and 8 remain.
        Dim Fil As String = PtFile("order.txt", "7,300,400,5,MH", "9,,,0,NOCOORD", "8,310,420,6,TC")
        ' Keeps the current column order (default "P,N,E,Z,D") so that the Finally can put it
        ' back. Without that, later tests would read text files in the swapped order.
        Dim Saved As Object = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "AppPntSet", "TxtFmt", "P,N,E,Z,D")
        ' With P,E,N,Z,D the second column is the easting, so "7,300,400,5,MH" gives easting 300
        ' and northing 400, printed as "7 300,400,5 MH".
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppPntSet", "TxtFmt", "P,E,N,Z,D")
        Try
            Assert.Equal({"7 300,400,5 MH", "8 310,420,6 TC"}, Text(PointSupport.PntFileRead(Fil)))
        Finally
            ' Restores the order even when the assertion fails.
            DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppPntSet", "TxtFmt", Saved)
        End Try
    End Sub

    <Fact>
    Public Sub CsvFilesWithAHeaderAreReadByItsColumnsAndKeepTheirExtendedFields()
        Start()
        Dim Ext As List(Of SurveyPoint) = Sample()
        ' ROAD and WIDTH are fields beyond the five basic ones. Only the CSV round trip is
        ' expected to keep them.
        Ext(0).Extended = New Dictionary(Of String, String) From {{"ROAD", "MAIN"}, {"WIDTH", "12"}}
        Ext(1).Extended = New Dictionary(Of String, String) From {{"ROAD", "SIDE"}, {"WIDTH", "8"}}
        Dim Csv As String = PtFile("ext.csv"), Txt As String = PtFile("ext.txt")
        Assert.True(PointSupport.PntFileWrite(Csv, Ext) AndAlso PointSupport.PntFileWrite(Txt, Ext))
        Dim Back As List(Of SurveyPoint) = PointSupport.PntFileRead(Csv)
        ' Compared with a fresh Sample() because Text ignores Extended, so only the basic fields
        ' are checked here.
        Assert.Equal(Text(Sample()), Text(Back))
        Assert.Equal({"MAIN 12", "SIDE 8"}, Back.Select(Function(P) P.Extended("ROAD") & " " & P.Extended("WIDTH")))
        ' A text file keeps no extended fields, and its header line is no point.
        Assert.Equal(Text(Sample()), Text(PointSupport.PntFileRead(Txt)))
        ' The header names the columns, so EAST before NORTH gives easting 400 and northing 300
        ' whatever TxtFmt holds. CODE lies beyond the basic fields and so becomes an extended
        ' field.
        Back = PointSupport.PntFileRead(PtFile("hdr.csv", "PNT,EAST,NORTH,ELEV,DESC,CODE", "7,400,300,5,MH,A1"))
        Assert.Equal({"7 400,300,5 MH"}, Text(Back))
        Assert.Equal("A1", Back(0).Extended("CODE"))
    End Sub

    <Fact>
    Public Sub AnAccessFileIsReadOverATempCopyLeftByAFailedRead()
        Start()
        Dim Fil As String = PtFile("left.mdb")
        ' Works on a copy of the test database kept beside the test assembly, so the shared file
        ' is never opened.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TestData", "Access.mdb"), Fil)
        ' Leaves a file at tempfile.mdb in the temp folder that is no database. The read must
        ' still return points with it in place.
        File.WriteAllText(Path.GetTempPath & "tempfile.mdb", "left behind")
        Assert.NotEmpty(PointSupport.PntFileRead(Fil))
    End Sub

    <Fact>
    Public Sub UnknownExtensionReadsNothingAndWritesNothing()
        Start()
        Dim Fil As String = PtFile("pnts.xyz", "1,2,3,4,X")
        ' An unknown extension yields an empty list rather than an exception, and the write
        ' reports False.
        Assert.Empty(PointSupport.PntFileRead(Fil))
        Assert.False(PointSupport.PntFileWrite(PtFile("out.xyz"), Sample()))
    End Sub

    <Fact>
    Public Sub AutoNumbersFollowTheHighestNumberAndExistingNumbersMoveOrAreKept()
        ' B7 is no number, so the highest point number in the drawing is 5.
        NewWithPoints("5,0,0,0,A", "B7,1,1,1,B")
        Dim Lst As New List(Of SurveyPoint) From {
            New SurveyPoint(New Point3d(2, 2, 2)) With {.RawDescription = "N1"},
            New SurveyPoint(New Point3d(3, 3, 3)) With {.RawDescription = "N2"}}
        ' Unnumbered points take the numbers after the highest: N1 becomes 6 and N2 becomes 7, as
        ' the final assertion shows.
        PtTrans(Sub() Points.Add(Lst, False))
        ' Point 5 already exists and ends at 9,9,9 with description MOVED, so an existing number
        ' moves rather than adding a duplicate.
        PtAddPoints("", "5,9,9,9,MOVED")
        ' With True, number 6 already held by N1 is kept. The expected list has no point at 4,4,4,
        ' so the incoming point is not added.
        PtTrans(Sub() Points.Add(New List(Of SurveyPoint) From {New SurveyPoint(New Point3d(4, 4, 4)) With {.Point = "6", .RawDescription = "KEPT?"}}, True))
        Assert.Equal({"5 9,9,9 MOVED", "6 2,2,2 N1", "7 3,3,3 N2", "B7 1,1,1 B"}, PtAll().OrderBy(Function(S) S).ToArray())
    End Sub

    <Fact>
    Public Sub RangesJoinRunsOfNumbersAndSplitBackIntoNumbers()
        Start()
        ' Input order doesn't matter. The numbers sort numerically (10 after 9, not after 1), runs
        ' 1-3 and 9-10 collapse, and 7 stands alone.
        Assert.Equal("1-3,7,9-10", Points.RangeString(New List(Of String) From {"3", "1", "2", "7", "10", "9"}))
        ' Expands the ranges back into ascending numbers, the inverse of RangeString.
        Assert.Equal({"1", "2", "3", "7", "9", "10"}, Points.RangeList("1-3,7,9-10"))
    End Sub

    <Fact>
    Public Sub AGroupRangeEndsTheRunOfNumbersBeforeAPointThatIsNoNumber()
        NewWithPoints("1,0,0,0,A", "2,1,0,0,B", "3,2,0,0,C", "A5,3,0,0,E")
        Dim Rng As String = ""
        PtTrans(Sub()
                    Points.GroupAdd("G1")
                    Points.GroupPointsAdd("G1", New List(Of String) From {"1", "2", "3", "A5"})
                    ' A5 is no number, so the run 1-3 closes and A5 follows after a comma, giving
                    ' "1-3,A5".
                    Rng = Points.GroupRange("G1")
                End Sub)
        Assert.Equal("1-3,A5", Rng)
    End Sub

    <Fact>
    Public Sub GroupsHoldTheirPointsThroughCopyRenameAndDelete()
        NewWithPoints("1,0,0,0,A", "2,1,0,0,B", "3,2,0,0,C")
        Dim Res As New List(Of String)
        ' G1 holds 1 and 3. G2 is copied from it and loses 1, leaving only 3. G1 is then renamed
        ' G3.
        PtTrans(Sub()
                    Points.GroupAdd("G1")
                    Points.GroupPointsAdd("G1", New List(Of String) From {"1", "3"})
                    Points.GroupCopy("G1", "G2")
                    Points.GroupPointsDelete("G2", New List(Of String) From {"1"})
                    Points.GroupRename("G1", "G3")
                    Res.Add(String.Join("|", Points.GroupNames()))
                    ' G3 gives "1,3" rather than "1-3" because point 2 is missing. "_All Points"
                    ' covers all three points as "1-3".
                    Res.Add(Points.GroupRange("G3") & " " & Points.GroupRange("G2") & " " & Points.GroupRange("_All Points"))
                    Points.GroupDelete("G2")
                    Res.Add(String.Join("|", Points.GroupNames()))
                    Res.Add(String.Join(",", Points.GetGroup("G3").Select(Function(P) P.Point)))
                End Sub)
        Assert.Equal({"_All Points|G2|G3", "1,3 3 1-3", "_All Points|G3", "1,3"}, Res)
        Assert.Equal(3, PtAll().Count)
    End Sub

End Class
