Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>More surface jobs (Sur* commands), each run behind its licence check on input built here.</summary>
Public Class SurfaceMoreJobsTests

    ''' <summary>
    ''' Makes a TIN stored under name from every class of a LAS file, in the mass points dialog, with
    ''' no filter but, where an interval is given, the one keeping the points within tolerance of its levels.
    ''' </summary>
    Private Sub MassTin(las As String, name As String, Optional interval As Decimal = 0, Optional tolerance As Decimal = 0)
        SdShown(Sub() AcApp.ShowModalDialog(New SurMassPoints),
                Sub(f)
                    SdNested(Sub() SdItem(f, "TbrOpn").PerformClick(), las)
                    SdItem(f, "ClaAll").PerformClick()
                    For Each Opt As String In {"BndApp", "DisApp", "ElvApp", "FacApp"}
                        Find(Of CheckBox)(f, Opt).Checked = False
                    Next
                    Find(Of CheckBox)(f, "IntApp").Checked = interval > 0
                    If interval > 0 Then
                        Find(Of NumericUpDown)(f, "IntVal").Value = interval
                        Find(Of NumericUpDown)(f, "IntTol").Value = tolerance
                    End If
                    Find(Of RadioButton)(f, "OutTin").Checked = True
                    Find(Of TextBox)(f, "TinNam").Text = name
                    SdNested(Sub() Find(Of Button)(f, "PrcTog").PerformClick())
                    f.Close()
                End Sub)
    End Sub

    <Fact>
    Public Sub SurMasPts_MakesTinFromLidarFileClasses()
        NewDrawing()
        MassTin(SdLas(Path.Combine(SdScratch(), "mass.las")), "Mass")
        Dim Tin As TinSurface = SdStoredTin("Mass")
        Assert.Equal(25, Tin.Points.Count)
        Assert.Equal(SdPlane(13, 27), Tin.ElevationAt(New Point3d(13, 27, 0)), 2)
    End Sub

    <Fact>
    Public Sub SurMasPts_IntervalKeepsPointsJustBelowAContour()
        NewDrawing()
        ' The plane lowered by 0.05: the 15 points on whole units now sit 0.05 below one.
        Dim Las As String = SdLas(Path.Combine(SdScratch(), "low.las"), SdPlanePoints().Select(Function(p) New Point3d(p.X, p.Y, p.Z - 0.05)).ToList())
        MassTin(Las, "Mass", 1, 0.1D)
        Assert.Equal(15, SdStoredTin("Mass").Points.Count)
    End Sub

    <Fact>
    Public Sub SurGrdPth_TracesDesignGradeBySampling()
        SdPlaneTin("Ground")
        SdShown(Sub() AcApp.ShowModalDialog(New SurGradePath),
                Sub(f)
                    Find(Of ComboBox)(f, "SurNam").Text = "Ground"
                    Find(Of RadioButton)(f, "MthPol").Checked = True
                    Find(Of CheckBox)(f, "PanSwp").Checked = False
                    Find(Of NumericUpDown)(f, "PerGrd").Value = 10
                    Find(Of NumericUpDown)(f, "HorVal").Value = 5
                    Find(Of NumericUpDown)(f, "TolVal").Value = 0.99D
                    Find(Of NumericUpDown)(f, "MaxVal").Value = 12
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub, {"12,13", "30,13"})
        Dim Pts As List(Of Point3d) = Vertices(SdOfType(Of Polyline3d)().Single())
        ' The plane's steepest grade is 11.18 %: steps of 5 climb at 10 % on it until past 12 long.
        Assert.Equal(4, Pts.Count)
        Assert.Equal(SdPlane(12, 13), Pts(0).Z, 6)
        For I As Integer = 1 To Pts.Count - 1
            Assert.Equal(SdPlane(Pts(I).X, Pts(I).Y), Pts(I).Z, 6)
            Dim Run As Double = Math.Sqrt((Pts(I).X - Pts(I - 1).X) ^ 2 + (Pts(I).Y - Pts(I - 1).Y) ^ 2)
            Assert.Equal(5, Run, 6)
            Assert.InRange(100 * (Pts(I).Z - Pts(I - 1).Z) / Run, 9.9, 10.1)
        Next
    End Sub

    <Fact>
    Public Sub SurGrdPth_TinEdgeWalkClimbsAtDesignGrade()
        SdPlaneTin("Ground")
        SdShown(Sub() AcApp.ShowModalDialog(New SurGradePath),
                Sub(f)
                    Find(Of ComboBox)(f, "SurNam").Text = "Ground"
                    Find(Of RadioButton)(f, "MthTin").Checked = True
                    Find(Of NumericUpDown)(f, "PerGrd").Value = 10
                    Find(Of ComboBox)(f, "TinDec").SelectedIndex = 1
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub, {"12,13", "30,13"})
        Dim Pts As List(Of Point3d) = Vertices(SdOfType(Of Polyline3d)().Single())
        Assert.True(Pts.Count > 2, "vertices " & Pts.Count)
        For I As Integer = 1 To Pts.Count - 1
            Assert.Equal(SdPlane(Pts(I).X, Pts(I).Y), Pts(I).Z, 6)
            Dim Run As Double = Math.Sqrt((Pts(I).X - Pts(I - 1).X) ^ 2 + (Pts(I).Y - Pts(I - 1).Y) ^ 2)
            Assert.InRange(100 * (Pts(I).Z - Pts(I - 1).Z) / Run, 9.99, 10.01)
        Next
    End Sub

    <Fact>
    Public Sub SurGrdVec_DueSouthVectorMeetsTargetOnlyAhead()
        SdPlaneTin("Ground")
        Behind(Sub() Surfaces.QuickMakeTin(SdPlanePoints().Select(Function(p) p + New Vector3d(0, 0, 2)).ToList(), "Upper"))
        ' Both point due south; the falling one would meet the upper plane only behind its start.
        Dim Ris As String = PtBlock("ANCHOR", New Point3d(10, 20, 0), "SLOPE=50")
        Dim Fal As String = PtBlock("FALL", New Point3d(30, 20, 0), "SLOPE=-50")
        PtTrans(Sub()
                    For Each Hnd As String In {Ris, Fal}
                        Dim Blk As BlockReference = ByHandle(Hnd).ObjectId.GetObject(OpenMode.ForWrite)
                        Blk.Rotation = 1.5 * Math.PI
                    Next
                End Sub)
        SdShown(Sub() AcApp.ShowModalDialog(New SurGradeVecs),
                Sub(f)
                    Find(Of ComboBox)(f, "PriLst").Text = "Ground"
                    Find(Of ComboBox)(f, "TarLst").Text = "Upper"
                    Find(Of ComboBox)(f, "DrwLst").Text = "Lines"
                    Find(Of CheckBox)(f, "DelOld").Checked = False
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub, {Ris & " " & Fal, ""})
        ' Due south at 50 % from the ground (102) the vector gains 0.55 a unit on the plane 2 above.
        Dim Ln As Line = SdOfType(Of Line)().Single()
        Assert.True(Ln.EndPoint.IsEqualTo(New Point3d(10, 20 - 2 / 0.55, SdPlane(10, 20 - 2 / 0.55) + 2), New Tolerance(0.000001, 0.000001)), Ln.EndPoint.ToString())
    End Sub

    <Fact>
    Public Sub SurGrdVec_DrawsSlopeVectorUpToTargetSurface()
        SdPlaneTin("Ground")
        Behind(Sub() Surfaces.QuickMakeTin(SdPlanePoints().Select(Function(p) p + New Vector3d(0, 0, 2)).ToList(), "Upper"))
        Dim Anc As String = PtBlock("ANCHOR", New Point3d(10, 20, 0), "SLOPE=50", "LENGTH=")
        SdShown(Sub() AcApp.ShowModalDialog(New SurGradeVecs),
                Sub(f)
                    Find(Of ComboBox)(f, "PriLst").Text = "Ground"
                    Find(Of ComboBox)(f, "TarLst").Text = "Upper"
                    Find(Of ComboBox)(f, "DrwLst").Text = "Lines"
                    Find(Of CheckBox)(f, "DelOld").Checked = False
                    Find(Of CheckBox)(f, "SetElv").Checked = True
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub, {Anc, ""})
        ' Due east at 50 % from the ground (102) the vector gains 0.4 a unit on a surface 2 above: 5 units.
        Dim Ln As Line = SdOfType(Of Line)().Single()
        Assert.Equal(New Point3d(10, 20, SdPlane(10, 20)), Ln.StartPoint)
        Assert.True(Ln.EndPoint.IsEqualTo(New Point3d(15, 20, SdPlane(15, 20) + 2), New Tolerance(0.000001, 0.000001)))
        Dim Blk As BlockReference = SdOfType(Of BlockReference)().Single(Function(b) b.Handle.ToString() = Anc)
        Assert.Equal(SdPlane(10, 20), Blk.Position.Z, 9)
        Dim Len As String = Nothing
        PtTrans(Sub()
                    For Each Id As ObjectId In Blk.AttributeCollection
                        Dim Att As AttributeReference = Id.GetObject(OpenMode.ForRead)
                        If Att.Tag = "LENGTH" Then Len = Att.TextString
                    Next
                End Sub)
        Assert.Equal(Math.Sqrt(5 ^ 2 + 2.5 ^ 2).ToString("0.000"), Len)
    End Sub

    ' Runs the pad design at 50 % slopes, drawing lines, on the plane TIN Ground with a closed pad at
    ' 105: picked by its handle, or placed interactively with the answers given. Gives the vectors drawn.
    Private Shared Function PadVectors(Optional Answers As String() = Nothing) As List(Of Point3d())
        SdPlaneTin("Ground")
        Dim Pad As String = SdPline(True, 105, 15, 15, 25, 16, 24, 26, 14, 25)
        SdShown(Sub() AcApp.ShowModalDialog(New SurPadDesign),
                Sub(f)
                    Find(Of ComboBox)(f, "UseUni").Text = "Percent"
                    Find(Of Control)(f, "CutSlp").Text = "50"
                    Find(Of Control)(f, "FilSlp").Text = "50"
                    Find(Of RadioButton)(f, "DrwLin").Checked = True
                    Find(Of CheckBox)(f, "IntMod").Checked = Answers IsNot Nothing
                    Find(Of CheckBox)(f, "CalVol").Checked = False
                    Find(Of CheckBox)(f, "GrpRes").Checked = False
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub, If(Answers, {Pad}))
        Dim Vecs As New List(Of Point3d())
        PtTrans(Sub()
                    For Each Pl As Polyline3d In SdOfType(Of Polyline3d)()
                        Dim Pts As Point3d() = Pl.Cast(Of ObjectId)().Select(Function(i) CType(i.GetObject(OpenMode.ForRead), PolylineVertex3d).Position).ToArray()
                        If Pts.Length = 2 Then Vecs.Add(Pts)
                    Next
                End Sub)
        Return Vecs
    End Function

    <Fact>
    Public Sub SurPadDes_DaylightsPadDownToGroundAtFillSlope()
        Dim Vecs As List(Of Point3d()) = PadVectors()
        ' The pad (105) stands above the ground everywhere: each vector falls at 50 % onto the ground.
        Assert.True(Vecs.Count >= 8)
        For Each V As Point3d() In Vecs
            Assert.Equal(105, V(0).Z, 6)
            Assert.Equal(SdPlane(V(1).X, V(1).Y), V(1).Z, 1)
            Assert.Equal(0.5, (V(0).Z - V(1).Z) / Math.Sqrt((V(1).X - V(0).X) ^ 2 + (V(1).Y - V(0).Y) ^ 2), 2)
        Next
    End Sub

    <Fact>
    Public Sub SurPadDes_UpKeywordRaisesPadAndDragGoesOn()
        Dim Vecs As List(Of Point3d()) = PadVectors({"15,15", "+", "15,15"})
        ' The pad, raised one unit by "+", is drawn with its vectors from 106.
        Assert.NotEmpty(Vecs)
        Assert.All(Vecs, Sub(v) Assert.Equal(106, v(0).Z, 6))
    End Sub

    ''' <summary>
    ''' Defines the template block TPL (a polyline from -5,0 over 0,0 to 5,-1, and the side slopes given)
    ''' and sweeps it, in the template dialog, every 10 along a 3D path from start to finish; gives the
    ''' path's handle.
    ''' </summary>
    Private Function SweepTemplate(start As Point3d, finish As Point3d, ParamArray slopes As Ray()) As String
        PtTrans(Sub()
                    Dim Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
                    Dim Tbl As BlockTable = Trn.GetObject(SupExtDatabase.ActDbs.BlockTableId, OpenMode.ForWrite)
                    Dim Def As New BlockTableRecord With {.Name = "TPL"}
                    Tbl.Add(Def) : Trn.AddNewlyCreatedDBObject(Def, True)
                    Dim Tpl As New Polyline()
                    Tpl.AddVertexAt(0, New Point2d(-5, 0), 0, 0, 0)
                    Tpl.AddVertexAt(1, New Point2d(0, 0), 0, 0, 0)
                    Tpl.AddVertexAt(2, New Point2d(5, -1), 0, 0, 0)
                    Def.AppendEntity(Tpl) : Trn.AddNewlyCreatedDBObject(Tpl, True)
                    For Each Rad As Ray In slopes
                        Def.AppendEntity(Rad) : Trn.AddNewlyCreatedDBObject(Rad, True)
                    Next
                End Sub)
        Dim PthHnd As String = SdAdd(New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({start, finish}), False))
        SdShown(Sub() AcApp.ShowModalDialog(New SurTplDesign),
                Sub(f)
                    Find(Of ListBox)(f, "BlkLst").SelectedItem = "TPL"
                    Find(Of NumericUpDown)(f, "TarInt").Value = 10
                    Find(Of CheckBox)(f, "GrpRes").Checked = False
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub, {PthHnd})
        Return PthHnd
    End Function

    <Fact>
    Public Sub SurTplDes_SweepsTemplateBlockAlongPath()
        SdPlaneTin("Ground")
        Dim PthHnd As String = SweepTemplate(New Point3d(10, 20, 110), New Point3d(30, 20, 110))
        ' A section every 10 along the path heading east: the template's left (-5) lies north.
        Dim Secs As New List(Of String)
        Using Tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            For Each Pl As Polyline3d In SdOfType(Of Polyline3d)().Where(Function(p) p.Handle.ToString() <> PthHnd)
                Secs.Add(String.Join(" ", Pl.Cast(Of ObjectId)().Select(Function(i) CType(Tr.GetObject(i, OpenMode.ForRead), PolylineVertex3d).Position).Select(Function(p) $"{p.X:0.###},{p.Y:0.###},{p.Z:0.###}")))
            Next
            Tr.Commit()
        End Using
        Assert.Equal({"10,25,110 10,20,110 10,15,109", "20,25,110 20,20,110 20,15,109", "30,25,110 30,20,110 30,15,109"}, Secs.OrderBy(Function(x) x).ToArray())
    End Sub

    <Fact>
    Public Sub SurTplDes_SlopesBothEdgesToGroundAtEveryStation()
        SdPlaneTin("Ground")
        ' Side slopes falling 1 in 2 from both template edges.
        Dim PthHnd As String = SweepTemplate(New Point3d(5, 20, 106), New Point3d(30.2, 20, 106),
                                             New Ray With {.BasePoint = New Point3d(-5, 0, 0), .SecondPoint = New Point3d(-7, -1, 0)},
                                             New Ray With {.BasePoint = New Point3d(5, -1, 0), .SecondPoint = New Point3d(7, -2, 0)})
        ' Sections across the path (constant X): 25.2 long at about 10 gives 3 spaces of 8.4.
        Dim Secs As New List(Of List(Of Point3d))
        Using Tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            For Each Pl As Polyline3d In SdOfType(Of Polyline3d)().Where(Function(p) p.Handle.ToString() <> PthHnd)
                Dim Pts As List(Of Point3d) = Pl.Cast(Of ObjectId)().Select(Function(i) CType(Tr.GetObject(i, OpenMode.ForRead), PolylineVertex3d).Position).ToList()
                If Pts.All(Function(p) Math.Abs(p.X - Pts(0).X) < 0.000001) Then Secs.Add(Pts)
            Next
            Tr.Commit()
        End Using
        Assert.Equal({5, 13.4, 21.8, 30.2}, Secs.Select(Function(p) Math.Round(p(0).X, 6)).OrderBy(Function(x) x).ToArray())
        For Each Sec As List(Of Point3d) In Secs
            ' Catch point, the three template points, catch point: each catch on the ground and
            ' reached from its own template edge at the 1 in 2 fall.
            Assert.Equal(5, Sec.Count)
            For Each Pair As Point3d() In {New Point3d() {Sec(1), Sec(0)}, New Point3d() {Sec(3), Sec(4)}}
                Assert.Equal(SdPlane(Pair(1).X, Pair(1).Y), Pair(1).Z, 2)
                Assert.Equal(-0.5, (Pair(1).Z - Pair(0).Z) / Math.Abs(Pair(1).Y - Pair(0).Y), 2)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Plots a TIN file with the plot all dialog, drawn as the option drawAs, heights above 100 doubled,
    ''' the interior drawn: the boxes cleared are emptied, the options unticked are cleared.
    ''' </summary>
    Private Sub PlotTinFile(fileName As String, drawAs As String, cleared As String(), unticked As String())
        SdShown(Sub() AcApp.ShowModalDialog(New SurPlotAll),
                Sub(f)
                    SdNested(Sub() Find(Of Button)(f, "FilSel").PerformClick(), fileName)
                    Find(Of RadioButton)(f, drawAs).PerformClick()
                    For Each Box As String In cleared
                        Find(Of TextBox)(f, Box).Text = ""
                    Next
                    Find(Of ComboBox)(f, "VerExg").Text = "2"
                    Find(Of TextBox)(f, "VerBas").Text = "100"
                    For Each Opt As String In unticked
                        Find(Of CheckBox)(f, Opt).Checked = False
                    Next
                    Find(Of CheckBox)(f, "DrwInt").Checked = True
                    Find(Of Button)(f, "Accept").PerformClick()
                End Sub)
    End Sub

    <Fact>
    Public Sub SurPltAll_PlotsTinFileAsFacesExaggerated()
        NewDrawing()
        PlotTinFile(SdTinFile(Path.Combine(SdScratch(), "plot.mst")), "DrwFac", {"SrcTxt", "LimMin", "LimMax"}, {"DrwExt", "GrpRes", "ZomRes", "PltNul"})
        ' Each of the 32 triangles as a face, its heights above 100 doubled.
        Dim Faces As List(Of Face) = SdOfType(Of Face)()
        Assert.Equal(32, Faces.Count)
        Assert.All(Faces, Sub(fc)
                              Dim V As Point3d = fc.GetVertexAt(1)
                              Assert.Equal(100 + 2 * (SdPlane(V.X, V.Y) - 100), V.Z, 6)
                          End Sub)
    End Sub

    <Fact>
    Public Sub SurPltAll_PlotsTinFileAsExaggeratedMeshOfEveryTriangle()
        NewDrawing()
        PlotTinFile(SdTinFile(Path.Combine(SdScratch(), "plotmesh.mst")), "DrwSdm", {"SrcTxt"}, {"DrwExt", "ZomRes"})
        ' All 32 triangles as faces of the 25 points: each a count of 3 and three indexes.
        Dim Msh As SubDMesh = SdOfType(Of SubDMesh)().Single()
        Assert.Equal(25, Msh.NumberOfVertices)
        Assert.Equal(32 * 4, Msh.FaceArray.Count)
    End Sub

    <Fact>
    Public Sub SurFilRev_ReviewsChosenFileAndDrawsItsExtents()
        NewDrawing()
        ' A folder of few neighbours (the temp folder holds thousands, slow to open in the tree).
        Dim Dir As String = Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "TorneTix.ReviewTest")).FullName
        SdTinFile(Path.Combine(Dir, "review.mst"))
        Dim Typ As Boolean
        SdShown(Sub() AcApp.ShowModalDialog(New SurReview),
                Sub(f)
                    Dim Lst As DataGridView = Find(Of DataGridView)(f, "FilLst")
                    ' Down the folder tree from the root to the folder, as a user opens it.
                    Dim Tre As TreeView = Find(Of TreeView)(f, "DirTre")
                    Dim Nod As TreeNode = Tre.Nodes.Find("/", True)(0)
                    For Each Part As String In Dir.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
                        Nod.Expand()
                        Nod = Nod.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = Part)
                    Next
                    Tre.SelectedNode = Nod
                    Lst.CurrentCell = Lst.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "review.mst").Cells(0)
                    GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Lst, {EventArgs.Empty})
                    Typ = Find(Of RadioButton)(f, "TypTin").Checked
                    Find(Of Button)(f, "ExtDrw").PerformClick()
                    f.Close()
                End Sub)
        Directory.Delete(Dir, True)
        Assert.True(Typ)
        Dim Box As Polyline = SdOfType(Of Polyline)().Single()
        Assert.Equal({"0,0", "0,40", "40,40", "40,0"}, Enumerable.Range(0, Box.NumberOfVertices).Select(Function(i) Box.GetPoint2dAt(i).X & "," & Box.GetPoint2dAt(i).Y).ToArray())
    End Sub

    <Fact>
    Public Sub SurCnvSec_TagsSectionBreakPointsInTurn()
        NewDrawing()
        Behind(Sub() SurCmdUtils.SectToPlan(), "Breaks", "BP#", "1,2", "3,4", "")
        Dim Tags As List(Of DBText) = SdOfType(Of DBText)()
        Assert.Equal({"BP1@1,2", "BP2@3,4"}, Tags.Select(Function(t) t.TextString & "@" & t.AlignmentPoint.X & "," & t.AlignmentPoint.Y).ToArray())
    End Sub

End Class
