Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

''' <summary>
''' Builds a closed body between a surface and a base elevation: every surface triangle becomes a
''' prism (its top on the surface, its bottom at the base, three side faces), collected in
''' polyface meshes of up to 5000 prisms each.
''' </summary>
Public Class SurMakeSolid
    Inherits Form

    ''' <summary>
    ''' Registry key under "MapWorks" for this dialog's saved base elevation and layer.
    ''' </summary>
    Private ObjKey As String = "SurSolMak"
    Private SurLst As ComboBox
    Private BasElv As TextBox
    Private SolLay As TextBox

    Public Sub New()
        Dim TblLyo As TableLayoutPanel = DialogRows.NewLayout(Me, "Surface Solid")
        SurLst = DialogRows.AddRow(TblLyo, "Surface:", DialogRows.SurfaceList())
        BasElv = DialogRows.AddRow(TblLyo, "Base Elevation:", New TextBox With {.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "BasElv", "0.0"))})
        SolLay = DialogRows.AddRow(TblLyo, "Layer:", New TextBox With {.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "SolLay", "SURFACE-SOLID"))})
        DialogRows.AddButtons(Me, TblLyo, AddressOf MakeSolid)
    End Sub

    ''' <summary>
    ''' The base elevation is used as entered, with no range check against the surface, and each
    ''' prism runs from its triangle's corners straight down or up to it.
    ''' </summary>
    Private Function MakeSolid() As Boolean
        If SurLst.SelectedIndex < 0 Then
            MsgBox("No surface selected.", MsgBoxStyle.Exclamation, Text)
            Return False
        End If
        Dim BasVal As Double
        If Not DialogRows.ReadNumber(BasElv, "Base Elevation", BasVal) Then Return False
        GenRegistry.RegPutValue("MapWorks", ObjKey, "BasElv", BasElv.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "SolLay", SolLay.Text)
        Dim MshCnt As Integer = 0
        Using CurTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Surfaces.Activate(SurLst.Text)
            Dim TriLst As List(Of Triangle) = Surfaces.GetTriangles(SurLst.Text)
            Dim LayOid As ObjectId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, SolLay.Text, -1)
            Dim ModSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            ' Each mesh holds at most 5000 prisms, which is 30000 vertices, so the 1-based Short
            ' vertex indices stay below 32767. For example, 12000 triangles give meshes for
            ' 0–4999, 5000–9999 and 10000–11999, three in all.
            Const ChkNum As Integer = 5000
            ' With no triangles the loop never runs, no mesh is made and the reported count is 0.
            For ChkBeg As Integer = 0 To TriLst.Count - 1 Step ChkNum
                Dim SolMsh As New PolyFaceMesh
                SolMsh.SetDatabaseDefaults()
                SolMsh.LayerId = LayOid
                ' The mesh is added to model space and the transaction before any vertex or face
                ' is appended, because AutoCAD requires a database-resident PolyFaceMesh for those
                ' calls.
                ModSpc.AppendEntity(SolMsh)
                CurTrn.AddNewlyCreatedDBObject(SolMsh, True)
                ' Vertex numbering restarts for each mesh, since face records index only their own
                ' mesh's vertices.
                Dim VtxNum As Short = 0
                For TriIdx As Integer = ChkBeg To Math.Min(ChkBeg + ChkNum, TriLst.Count) - 1
                    Dim CurTri As Triangle = TriLst(TriIdx)
                    ' Each prism gets six vertices of its own, even where they coincide with a
                    ' neighbour's, which keeps the index arithmetic fixed at 6 per triangle.
                    Dim TopPts As Point3d() = {CurTri.PointA, CurTri.PointB, CurTri.PointC}
                    For Each TopPnt As Point3d In TopPts
                        AddVertex(SolMsh, CurTrn, TopPnt)
                    Next
                    For Each TopPnt As Point3d In TopPts
                        AddVertex(SolMsh, CurTrn, New Point3d(TopPnt.X, TopPnt.Y, BasVal))
                    Next
                    ' Indices are 1-based: tops VtxNum+1..+3, bottoms +4..+6.
                    Dim T1 As Short = VtxNum + 1S, T2 As Short = VtxNum + 2S, T3 As Short = VtxNum + 3S
                    Dim B1 As Short = VtxNum + 4S, B2 As Short = VtxNum + 5S, B3 As Short = VtxNum + 6S
                    ' Worked indices: the first prism uses tops 1–3 and bottoms 4–6, the second
                    ' uses 7–9 and 10–12. The bottom face lists B1, B3, B2, reversing the top's
                    ' winding so the two faces point opposite ways.
                    AddFace(SolMsh, CurTrn, New FaceRecord(T1, T2, T3, 0))
                    AddFace(SolMsh, CurTrn, New FaceRecord(B1, B3, B2, 0))
                    AddFace(SolMsh, CurTrn, New FaceRecord(T1, B1, B2, T2))
                    AddFace(SolMsh, CurTrn, New FaceRecord(T2, B2, B3, T3))
                    AddFace(SolMsh, CurTrn, New FaceRecord(T3, B3, B1, T1))
                    VtxNum += 6S
                Next
                MshCnt += 1
            Next
            CurTrn.Commit()
        End Using
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Solid Meshes Created: " & MshCnt, True)
        Return True
    End Function

    Private Shared Sub AddVertex(ByVal SolMsh As PolyFaceMesh, ByVal CurTrn As Transaction, ByVal VtxPnt As Point3d)
        ' Appends one vertex to the mesh and registers it with the transaction so it is committed
        ' with the mesh.
        Dim MshVtx As New PolyFaceMeshVertex(VtxPnt)
        SolMsh.AppendVertex(MshVtx)
        CurTrn.AddNewlyCreatedDBObject(MshVtx, True)
    End Sub

    ''' <summary>
    ''' A face record only refers to vertices by index, so the prism's vertices must already be
    ''' appended when this is called.
    ''' </summary>
    Private Shared Sub AddFace(ByVal SolMsh As PolyFaceMesh, ByVal CurTrn As Transaction, ByVal FacRec As FaceRecord)
        SolMsh.AppendFaceRecord(FacRec)
        CurTrn.AddNewlyCreatedDBObject(FacRec, True)
    End Sub

End Class
