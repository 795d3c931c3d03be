Imports Autodesk.AutoCAD.Geometry
Imports ProjNet.CoordinateSystems
Imports ProjNet.CoordinateSystems.Transformations
Imports TorneTix

''' <summary>
''' The rules the jobs rest on, through the plug-in's own code: the licence check, the
''' triangulation, LAS files and coordinate conversion.
''' </summary>
Public Class CoreRulesTests

    ''' <summary>
    ''' Stores a 24-letter code and checks that it lands in the registry under MapWorks, AppLicense,
    ''' LicCod. It then shows that SysLicValidate refuses both module 1 and module 0 while the
    ''' licence value stays 0.
    ''' </summary>
    <Fact>
    Public Sub StoredLicenceCodeIsKeptButPassesNoCheck()
        Start()
        Try
            Assert.True(SysLicSetCode("ABCDEFGHIJKLMNOPQRSTUVWX"))
            Assert.Equal("ABCDEFGHIJKLMNOPQRSTUVWX", CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", "AppLicense", "LicCod", "")))
            ' After SysLicValReset the licence value reads 0, even though a code is still stored.
            SysLicValReset()
            Assert.Equal(0, SysLicValue())
            Dim Refused As Boolean = True
            ' Refused ends True only when SysLicValidate(1) returns False; the refusal message is
            ' looked for in the text Behind returns.
            Dim Output As String = Behind(Sub() Refused = Not SysLicValidate(1))
            Assert.True(Refused)
            ' A stored code that fails is reported with the machine's address from GetMacAddress,
            ' not as a code that was never entered.
            Assert.Contains("licence code is not valid for this machine (" & GetMacAddress() & ")", Output)
            Assert.DoesNotContain("no licence code has been entered", Output)
            ' No module is enabled, so even a check that asks for none is refused.
            Dim Passed As Boolean = True
            Behind(Sub() Passed = SysLicValidate(0))
            Assert.False(Passed)
        Finally
            ' The Finally block clears the code and resets the value even when an assertion fails,
            ' so later tests find no stored licence.
            SysLicSetCode("")
            SysLicValReset()
        End Try
    End Sub

    <Fact>
    Public Sub TriangulateKeepsTheEmptyCircleRule()
        ' Across the quadrilateral A B C D the circle through A, B, C holds D, so the diagonal is B-D.
        Dim Pts As New List(Of Point3d) From {
            New Point3d(0, 0, 1), New Point3d(4, -1, 2), New Point3d(8, 0, 3), New Point3d(4, 5, 4)}
        ' The circle through A, B and C has centre 4,7.5 and radius 8.5. D lies only 2.5 from that
        ' centre, inside the circle, so the A-C diagonal would break the rule.
        Dim Tris As List(Of Triangle) = Triangulation.Triangulate(Pts, False)
        ' Each triangle becomes its sorted corner strings, and the triangles are sorted too, so
        ' neither output order nor winding affects the comparison.
        Dim Corners As List(Of String) = Tris.Select(Function(t) String.Join(" ",
            {t.PointA, t.PointB, t.PointC}.Select(Function(p) p.X & "," & p.Y & "," & p.Z).OrderBy(Function(s) s))).OrderBy(Function(s) s).ToList()
        ' Both expected triangles share the corners 4,-1,2 and 4,5,4, which is the B-D edge.
        Assert.Equal({"0,0,1 4,-1,2 4,5,4", "4,-1,2 4,5,4 8,0,3"}, Corners)
    End Sub

    <Fact>
    Public Sub TriangulateSkipsRepeatsAndNeedsThreePoints()
        ' The third point repeats the first one's X and Y with Z 9. That leaves three distinct
        ' positions, so the result is one triangle and none of its corners has Z 9.
        Dim Pts As New List(Of Point3d) From {
            New Point3d(0, 0, 1), New Point3d(10, 0, 2), New Point3d(0, 0, 9), New Point3d(0, 10, 3)}
        Dim Tris As List(Of Triangle) = Triangulation.Triangulate(Pts, False)
        Assert.Single(Tris)
        Assert.DoesNotContain(9.0, {Tris(0).PointA.Z, Tris(0).PointB.Z, Tris(0).PointC.Z})
        ' With only two points an empty list comes back rather than an error.
        Assert.Empty(Triangulation.Triangulate(Pts.Take(2).ToList(), False))
    End Sub

    <Fact>
    Public Sub LasFileWrittenByTheCloudReadsBackTheSamePoints()
        Dim LasFil As String = Path.Combine(Path.GetTempPath(), "ttx_core_roundtrip.las")
        Dim Written As New List(Of Point3d) From {
            New Point3d(1000.25, 2000.5, 10.75), New Point3d(1010.0, 2005.13, 12.0), New Point3d(995.5, 1990.01, 9.33)}
        Using Cld As New CloudFile
            Cld.AddList(Written)
            Cld.Export(LasFil)
        End Using
        Using Cld As New CloudFile
            ' Only class 0 is imported; all three points coming back shows that the export wrote
            ' them in that class.
            Cld.ClassLimits = New List(Of Byte) From {0}
            Cld.Import(LasFil)
            Dim Read As List(Of Point3d) = Cld.Points
            Assert.Equal(Written.Count, Read.Count)
            For I As Integer = 0 To Written.Count - 1
                ' LAS keeps coordinates as scaled integers, so each point is compared within
                ' 0.001, in the order it was written.
                Assert.True(Written(I).IsEqualTo(Read(I), New Tolerance(0.001, 0.001)), Written(I).ToString() & " read as " & Read(I).ToString())
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ProjectTransformPointMatchesProjNet()
        Start()
        Dim Geo As New Point3d(-93.5, 45.25, 0)
        Dim Utm As Point3d
        ' Longitude -93.5 falls in UTM zone 15, since floor((-93.5 + 180) / 6) + 1 = 15, and
        ' latitude 45.25 is north. ProjNet takes longitude first, as X then Y.
        Behind(Sub() Utm = Project.TransformPoint("LL84", "UTM84-15N", Geo))
        Dim Factory As New CoordinateTransformationFactory()
        Dim Trans As ICoordinateTransformation = Factory.CreateFromCoordinateSystems(GeographicCoordinateSystem.WGS84, ProjectedCoordinateSystem.WGS84_UTM(15, True))
        Dim Expected As Double() = Trans.MathTransform.Transform(New Double() {Geo.X, Geo.Y})
        ' Precision 3 compares to three decimal places, which is millimetres in UTM metres.
        Assert.Equal(Expected(0), Utm.X, 3)
        Assert.Equal(Expected(1), Utm.Y, 3)
    End Sub

End Class
