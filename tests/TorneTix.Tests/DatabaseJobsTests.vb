Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix

''' <summary>
''' The jobs that read Access databases through the DsDbsJet helper (AppSupport.DbGet*). Data\Access.mdb
''' (copied beside the tests as TestData\Access.mdb) holds the point tables POINTS, COORDS and
''' Coordinates and the gINT tables POINT and LITHOLOGY.
''' </summary>
Public Class DatabaseJobsTests

    ''' <summary>
    ''' The path is built from the test run's base directory, so the data file must sit in TestData
    ''' beside the test assembly.
    ''' </summary>
    Private Shared ReadOnly AccessMdb As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TestData", "Access.mdb")

    <Fact>
    Public Sub PntFilImpReadsThePointTablesOfAccessFiles()
        NewWithPoints()
        ' The same database is copied under three extensions. File.Copy without overwrite throws
        ' if the name already exists in the folder.
        Dim Fils As String() = {"jet.mdb", "jet.cgx", "jet.zak"}.Select(Function(n) PtFile(n)).ToArray()
        For Each Fil As String In Fils : File.Copy(AccessMdb, Fil) : Next
        PtDialog(New PntFileImport(),
                 Sub(F)
                     Find(Of CheckBox)(F, "MatApp").Checked = False
                     For Each Fil As String In Fils
                         ' Each grid row holds the file name and its folder, with a trailing
                         ' separator on the folder.
                         Find(Of DataGridView)(F, "PrcGrd").Rows.Add(Path.GetFileName(Fil), Path.GetDirectoryName(Fil) & Path.DirectorySeparatorChar)
                     Next
                     Find(Of Button)(F, "Accept").PerformClick()
                 End Sub)
        ' Each point reads as its number, then x,y,z, then its description; point 2 has an empty
        ' description, hence the trailing space. The four points appear once each, although three
        ' copies were listed.
        Assert.Equal({"1 2000.25,5000.5,101.5 IP", "2 2020,5010,102 ", "7 400,300,12.5 CP", "9 700,600,8 TP"}, PtAll().OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub GeoBorImpInsertsTheHolesOfAGintDatabaseWithTheirLithology()
        PrjKit.Drawing("")
        ' Selects the ImpGin tab, sets the database path, evaluates it with GinEvl and then
        ' accepts.
        ShownDialog(Sub() Application.ShowModalDialog(New GeoBoreImport),
            Sub(f)
                Dim Tab As TabControl = Find(Of TabControl)(f, "TabCon")
                Tab.SelectedTab = Tab.TabPages("ImpGin")
                Find(Of TextBox)(f, "GinDbs").Text = AccessMdb
                Find(Of Button)(f, "GinEvl").PerformClick()
                Find(Of Button)(f, "Accept").PerformClick()
            End Sub)
        ' Each hole becomes a block reference placed at its X, Y and elevation.
        Dim Bor As List(Of BlockReference) = PrjKit.Entities().OfType(Of BlockReference)().ToList()
        Assert.Equal({New Point3d(2000, 1000, 50), New Point3d(2030, 1010, 48)}, Bor.Select(Function(b) b.Position))
        ' GeoBoreSupport is reached by reflection on the plug-in assembly. GetBoreData is invoked
        ' as a shared method with the first hole's ObjectId, inside a transaction on
        ' SupExtDatabase.ActDbs.
        Dim Sup As Type = GetType(Project).Assembly.GetType("TorneTix.GeoBoreSupport")
        Dim Dat As System.Data.DataTable = Nothing
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            Dat = CType(Sup.GetMethod("GetBoreData").Invoke(Nothing, {Bor(0).ObjectId}), System.Data.DataTable)
            Trn.Commit()
        End Using
        ' The first hole's layers come back in row order as code, depth and comment.
        Assert.Equal({"SM 1.5 Sand", "CL 4 Clay"}, Dat.Rows.Cast(Of System.Data.DataRow).Select(Function(r) r("Code") & " " & r("Depth") & " " & r("Comment")))
    End Sub

End Class
