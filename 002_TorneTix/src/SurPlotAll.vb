' Turns a loaded surface into AutoCAD model-space geometry, driven by a settings form; the surface
' is either a regular elevation grid or a triangulated irregular network. Accept_Click reads the
' form into shared fields and may project coordinates from the source system in SrcTxt to the
' drawing's system. It then draws points, 3D faces or a mesh inside one transaction, passing
' vertices through CheckPoint, which filters by null value, boundary polygon and elevation range
' and applies vertical exaggeration. Grid meshes are gathered into a DsRectMesh and built by
' PolyMeshAdd inside that same transaction, and TinGetBorder chains the TIN's border edges into an
' outline. Form options are saved with RegPutValue on closing and restored with RegGetValue on
' load.
#Region " Imports "

Imports System.Collections.Generic
Imports System.Windows.Forms

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports DotNetSupp

#End Region

Partial Public Class SurPlotAll

#Region " Routine"

    ''' <summary>
    ''' Rectangular mesh description passed from Accept_Click to PolyMeshAdd; the code here fills
    ''' only Type, RowCnt, ColCnt and PntArr, and Type selects 1 polygon mesh, 2 polyface mesh or 3
    ''' subdivision mesh.
    ''' </summary>
    Private Structure DsRectMesh

        Dim Handle As Long
        ''' <summary>
        ''' Vertices indexed (row, column), with row 0 built at the grid's NorMin and column 0 at
        ''' EasMin; PolyMeshAdd reads it row by row.
        ''' </summary>
        Dim PntArr(,) As Point3D
        Dim Layer As String
        Dim Color As Integer

        '---2D Mesh
        Dim Type As Byte
        ''' <summary>
        ''' RowCnt and ColCnt must equal PntArr's upper bounds plus one, because PolyMeshAdd walks
        ''' the array from 0 to each count minus 1.
        ''' </summary>
        Dim RowCnt As Integer
        Dim ColCnt As Integer
        Dim TotCnt As Integer

        '---Boundary
        Dim TopWid As Double
        Dim BotWid As Double
        Dim LftHgt As Double
        Dim RgtHgt As Double
        Dim AvgWid As Double
        Dim AvgHgt As Double

        '---Interior
        Dim TopInt As Double
        Dim BotInt As Double
        Dim LftInt As Double
        Dim RgtInt As Double

        '---XData
        Dim XdaLst As List(Of String)

    End Structure

#End Region

#Region " Definitions "

    ''' <summary>
    ''' Coordinate system code of the drawing, read on load; when it is not valid the source
    ''' controls are disabled and no projection takes place.
    ''' </summary>
    Private DwgCod As String = ""                '---Drawing Coordinate System
    ''' <summary>
    ''' Coordinate system code of the loaded file, described to the user by FilSys_Click through
    ''' Project.WktInfo.
    ''' </summary>
    Private FilCod As String = ""                '---File Coordinate System

    ''' <summary>
    ''' Supplies the row and column counts, the cell width and height, the origin at EasMin/NorMin
    ''' and the null marker value that every grid branch relies on.
    ''' </summary>
    Private GrdHed As GridSupport.GridHeader        'Rectangular Grid Header
    ''' <summary>
    ''' Elevations indexed (row, column); Accept_Click may overwrite null cells with VerBot in
    ''' place, so that change stays in the buffer afterwards.
    ''' </summary>
    Private GrdDat As Double(,)                     'Rectangular Grid Buffer

    ''' <summary>
    ''' Supplies the triangle and edge counts; an edge count of 0 makes the edge list get built
    ''' before the outline is traced.
    ''' </summary>
    Private TinHed As TinSupport.OldHeader          'TIN File Header
    Private TinPts() As Point3d                     'TIN File Point List
    ''' <summary>
    ''' Each triangle names its corners by the indices Id1, Id2 and Id3 into TinPts.
    ''' </summary>
    Private TinLnk() As TinSupport.TinTriangle      'TIN File Link List
    ''' <summary>
    ''' An edge whose Int flag is false is treated as a border edge by TinGetBorder.
    ''' </summary>
    Private TinEdg() As TinSupport.TinEdge          'TIN File Edge List

    ''' <summary>
    ''' Boundary polygon tested by CheckPoint while BndAct is set; it is filled from a picked
    ''' rectangle or from a selected object in LimTyp_SelectedIndexChanged.
    ''' </summary>
    Private BndPts As New List(Of Point3d)          'Active Bound List
    Private BndAct As Boolean                       'Active Bound Flag

    ''' <summary>
    ''' Set by Accept_Click when either limit box holds a value; the limit left blank then keeps its
    ''' default of -32000 or 32000.
    ''' </summary>
    Private ElvChk As Boolean                       'Active Elevation Check Flag
    Private PrjAct As Boolean                       'Coordinate Transformation Active Flag

    Private ElvMin As Double                        'Minimum Elevation Value
    Private ElvMax As Double                        'Maximum Elevation Value
    ''' <summary>
    ''' CheckPoint rescales accepted elevations about VerBot by VerFac, and VerBot also replaces
    ''' grid null cells when PltNul is checked.
    ''' </summary>
    Private VerFac As Double                        'Vertical Exaggeration
    Private VerBot As Double                        'Exaggeration Base

    ''' <summary>
    ''' Surface extents; Accept_Click overwrites them with projected values when a transformation is
    ''' active, and ExtProcess draws, shows or zooms to the rectangle they span.
    ''' </summary>
    Private MinPnt As Point3d                       'Minimum Extent
    Private MaxPnt As Point3d                       'Maximum Extent

    ''' <summary>
    ''' Key under which form settings are saved and restored, also passed as the help topic.
    ''' </summary>
    Private ObjKey As String = "SurPltAll"

#End Region

#Region " Constructor"

    ''' <summary>
    ''' Creates the designer controls first, so FilSel exists before its Click event is wired to
    ''' FilSel_Click through AddHandler.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

        AddHandler FilSel.Click, AddressOf FilSel_Click

    End Sub

#End Region

#Region " Accept Action"

    ''' <summary>
    ''' Decides the projection first because every drawing branch checks PrjAct, then reads limits
    ''' and exaggeration, draws the chosen interior geometry and the optional TIN outline in one
    ''' transaction, commits, reports elapsed time and closes the form. Grid rows run west to east
    ''' from EasMin and step north by CelHgt from NorMin, and each row is projected as one list.
    ''' When GrpRes is on and ids were collected, which happens only for points and faces, they are
    ''' put in a new group keyed PLOTSURF_ plus a date-time key.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' The easting starts one cell west of EasMin so the first increment lands on it; for
        ' example EasMin 500 and CelWid 10 give columns at 500, 510, 520.
        Dim NorSta As Double
        Dim EasSta As Double
        ' Elevation of the current cell, taken straight from GrdDat before any rescaling by
        ' CheckPoint.
        Dim GlbZ As Double

        '---Check Action
        PrjAct = False

        '---Check Coordinates
        If IsValid(SrcTxt.Text) AndAlso IsValid(DwgCod) Then
            '---Update Coordinate Transformation
            MinPnt = Project.TransformPoint(SrcTxt.Text, DwgCod, MinPnt)
            ' MaxPnt is projected as well, so the zoom window below uses drawing coordinates.
            MaxPnt = Project.TransformPoint(SrcTxt.Text, DwgCod, MaxPnt)
            ' Every drawing branch below checks this flag before transforming its points.
            PrjAct = True
        End If

        '---Zoom
        If ZomRes.Checked Then ZoomWindow(ActEdt, MinPnt, MaxPnt, 0.1)

        '---Set Start Time
        Dim SttTim As DateTime = Now

        '---Show
        EchoString(ActEdt, "DS> Generating Geometry ... ", False)
        ' Lets the prompt text appear before the long geometry loops keep the interface busy.
        DoEvents()

        '---Check Flag
        ElvChk = False

        '---Get Exaggeration Factor
        VerFac = VerExg.Text

        '---Get Exaggeration Bottom
        VerBot = VerBas.Text

        '---Set Limits
        ElvMin = -32000
        ' Wide defaults keep an unset bound effectively open; for example LimMax 100 alone leaves
        ' ElvMin at -32000, and CheckPoint rejects only Z above 100.
        ElvMax = 32000

        '---Check Maximum
        If IsValid(LimMax.Text) Then
            ' The text is assigned straight to a Double through implicit conversion, and any value
            ' turns on ElvChk so that CheckPoint tests the range.
            ElvMax = LimMax.Text
            ElvChk = True
        End If

        '---Check Minimum            
        If IsValid(LimMin.Text) Then
            ' Limits are compared with the elevation before exaggeration, because CheckPoint
            ' rescales only after the range test passes.
            ElvMin = LimMin.Text
            ElvChk = True
        End If

        '---Check Geometry
        If PltNul.Checked And TypGrd.Checked Then

            '---Look for Nulls
            For i As UInteger = 0 To GrdHed.NumRow - 1
                ' Null cells become VerBot in GrdDat itself, so CheckPoint's null test no longer
                ' rejects them and they are drawn at the exaggeration base.
                For j As UInteger = 0 To GrdHed.NumCol - 1

                    '---Check Grid Value
                    If GrdDat(i, j) = GrdHed.NulVal Then

                        '---Set Base Elevation
                        GrdDat(i, j) = VerBot

                    End If

                Next
            Next

        End If

        '---Groups
        Dim ObjLst As New List(Of ObjectId)

        '---Flag
        Dim ShoAct As Boolean = SysEvt.Checked

        '---Get Database
        Dim CurDbs As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

        '---Start Transaction
        Using WrkTrn As Transaction = CurDbs.TransactionManager.StartTransaction()


            '---Block Table
            Dim BlkTbl As BlockTable = WrkTrn.GetObject(CurDbs.BlockTableId, OpenMode.ForRead)

            '---Block Table Record
            Dim BlkRec As BlockTableRecord = WrkTrn.GetObject(BlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            '---Check Interior
            If DrwInt.Checked Then

                '---Draw Geometry
                If TypGrd.Checked Then

                    '---Check 3D Entity
                    If DrwPts.Checked Then

                        '---Set Northing
                        NorSta = GrdHed.NorMin

                        '---Progress 
                        ProgressInit(ActEdt, "Plotting: ", GrdHed.NumRow)

                        '---Go Through Rows
                        For i As Long = 0 To GrdHed.NumRow - 1

                            '---Initial Geometry List
                            Dim PntLst As New List(Of Point3d)

                            '---Set Easting
                            EasSta = GrdHed.EasMin - GrdHed.CelWid

                            '---Go Through Columns
                            For j As Long = 0 To GrdHed.NumCol - 1

                                '---Increment Easting
                                EasSta += GrdHed.CelWid

                                '---Set Elevation
                                GlbZ = GrdDat(i, j)

                                '---Add Geometry
                                PntLst.Add(New Point3d(EasSta, NorSta, GlbZ))

                            Next j

                            '---Check Projection
                            If PrjAct Then PntLst = Project.TransformPoints(SrcTxt.Text, DwgCod, PntLst)

                            '---Go Through Geometry
                            For Each WrkPnt As Point3d In PntLst

                                '---Check Elevation
                                If CheckPoint(WrkPnt) Then

                                    '---Set Point
                                    Dim AddPnt As New Point3D(WrkPnt.X, WrkPnt.Y, WrkPnt.Z)

                                    '---Dimension
                                    Dim NewPnt As New DBPoint(AddPnt)

                                    '---Set Default Database
                                    NewPnt.SetDatabaseDefaults(CurDbs)

                                    '---Append Entity
                                    BlkRec.AppendEntity(NewPnt)

                                    '---Start Transaction
                                    WrkTrn.AddNewlyCreatedDBObject(NewPnt, True)

                                    '---Add to List
                                    ObjLst.Add(NewPnt.ObjectId)

                                End If

                            Next

                            '---Bump Northing
                            NorSta += GrdHed.CelHgt

                            '---Check Show
                            If ShoAct Then DoEvents()

                            '---Bump Progress 
                            ProgressBump(ActEdt)

                        Next

                        '---Progress Stop
                        ProgressStop(ActEdt)

                        '---Check Face Entity
                    ElseIf DrwFac.Checked Then

                        '---Set Northing
                        NorSta = GrdHed.NorMin

                        '---Set Easting
                        EasSta = GrdHed.EasMin - GrdHed.CelWid

                        '---Initial Geometry List
                        Dim PrvLst As New List(Of Point3D)

                        '---Go Through Columns
                        For j As Long = 0 To GrdHed.NumCol - 1

                            '---Increment Easting
                            EasSta += GrdHed.CelWid

                            '---Set Elevation
                            GlbZ = GrdDat(0, j)

                            '---Add Geometry
                            PrvLst.Add(New Point3D(EasSta, NorSta, GlbZ))

                        Next j

                        '---Check Projection
                        If PrjAct Then PrvLst = Project.TransformPoints(SrcTxt.Text, DwgCod, PrvLst)

                        '---Progress init
                        ProgressInit(ActEdt, "Plotting: ", GrdHed.NumRow)

                        '---Go Through Rows
                        For i As Long = 1 To GrdHed.NumRow - 1

                            '---Initial Geometry List
                            Dim NewLst As New List(Of Point3D)

                            '---Bump Northing
                            NorSta += GrdHed.CelHgt

                            '---Set Easting
                            EasSta = GrdHed.EasMin - GrdHed.CelWid

                            '---Go Through Columns
                            For j As Long = 0 To GrdHed.NumCol - 1

                                '---Increment Easting
                                EasSta += GrdHed.CelWid

                                '---Set Elevation
                                GlbZ = GrdDat(i, j)

                                '---Add Geometry
                                NewLst.Add(New Point3D(EasSta, NorSta, GlbZ))

                            Next j

                            '---Check Projection
                            If PrjAct Then NewLst = Project.TransformPoints(SrcTxt.Text, DwgCod, NewLst)

                            '---Draw Faces
                            For j As UInteger = 0 To GrdHed.NumCol - 2

                                '---Set Point 1
                                Dim Pnt1 As Point3D = PrvLst(j)
                                ' Corners go previous row j, current row j, current row j+1,
                                ' previous row j+1, walking the cell's perimeter; a face is drawn
                                ' only if all four corners pass CheckPoint, so one rejected corner
                                ' drops the whole cell.
                                Dim Pnt2 As Point3D = NewLst(j)
                                Dim Pnt3 As Point3D = NewLst(j + 1)
                                Dim Pnt4 As Point3D = PrvLst(j + 1)

                                '---Check Points
                                If CheckPoint(Pnt1) AndAlso CheckPoint(Pnt2) AndAlso _
                                   CheckPoint(Pnt3) AndAlso CheckPoint(Pnt4) Then

                                    '---Assign Points
                                    Dim AddPt1 As New Point3d(Pnt1.X, Pnt1.Y, Pnt1.Z)
                                    ' The new points copy locals that CheckPoint received ByRef,
                                    ' so they already carry any exaggeration it applied.
                                    Dim AddPt2 As New Point3d(Pnt2.X, Pnt2.Y, Pnt2.Z)
                                    Dim AddPt3 As New Point3d(Pnt3.X, Pnt3.Y, Pnt3.Z)
                                    Dim AddPt4 As New Point3d(Pnt4.X, Pnt4.Y, Pnt4.Z)

                                    '---Create Face
                                    Dim NewFac As New Face(AddPt1, AddPt2, AddPt3, AddPt4, True, True, True, True)
                                    ' Face colour follows the layer, and the four True arguments
                                    ' make every edge of the face visible.
                                    NewFac.ColorIndex = ColorByLayer

                                    '---Append Entity
                                    BlkRec.AppendEntity(NewFac)

                                    '---Start Transaction
                                    WrkTrn.AddNewlyCreatedDBObject(NewFac, True)

                                    '---Add to List
                                    ObjLst.Add(NewFac.ObjectId)

                                End If

                            Next

                            '---Set Row
                            PrvLst = NewLst

                            '---Check Show
                            If ShoAct Then DoEvents()

                            '---Bump Progress 
                            ProgressBump(ActEdt)

                        Next

                        '---Progress Stop
                        ProgressStop(ActEdt)

                        '---Check Polymeshes
                    Else

                        '---Set Northing
                        NorSta = GrdHed.NorMin

                        '---Set Defaults
                        Dim DsRct As New DsRectMesh
                        ' The grid mesh branch never calls CheckPoint, so no boundary, limit, null
                        ' test or exaggeration applies; DrawOptionChange clears the limits and
                        ' forces null cells to VerBot for these options.
                        If DrwPgm.Checked Then
                            DsRct.Type = 1
                        ElseIf DrwPfm.Checked Then
                            DsRct.Type = 2
                        ElseIf DrwSdm.Checked Then
                            DsRct.Type = 3
                        End If
                        ' These counts match the PntArr bounds allocated below, and PolyMeshAdd
                        ' walks the array with them.
                        DsRct.ColCnt = GrdHed.NumCol
                        DsRct.RowCnt = GrdHed.NumRow

                        '---Allocate List
                        ReDim DsRct.PntArr(GrdHed.NumRow - 1, GrdHed.NumCol - 1)

                        '---Progress 
                        ProgressInit(ActEdt, "Preparing: ", GrdHed.NumRow)

                        '---Go Through Rows
                        For i As Long = 0 To GrdHed.NumRow - 1

                            '---Initialize
                            Dim NewLst As New List(Of Point3D)

                            '---Set Easting
                            EasSta = GrdHed.EasMin - GrdHed.CelWid

                            '---Go Through Columns
                            For j As Long = 0 To GrdHed.NumCol - 1

                                '---Increment Easting
                                EasSta += GrdHed.CelWid

                                '---Set Elevation
                                GlbZ = GrdDat(i, j)

                                '---Add Geometry
                                NewLst.Add(New Point3D(EasSta, NorSta, GlbZ))

                            Next j

                            '---Check Projection
                            If PrjAct Then NewLst = Project.TransformPoints(SrcTxt.Text, DwgCod, NewLst)

                            ' The projected row keeps the column order it was built in, so k
                            ' equals the column index of each point.
                            Dim k As Integer = 0
                            For Each WrkPnt As Point3D In NewLst
                                DsRct.PntArr(i, k) = WrkPnt
                                k += 1
                            Next

                            '---Bump Northing
                            NorSta += GrdHed.CelHgt

                            '---Check Show
                            If ShoAct Then DoEvents()

                            '---Bump Progress 
                            ProgressBump(ActEdt)

                        Next

                        '---Progress Stop
                        ProgressStop(ActEdt)

                        '---Draw Polymeshes
                        Dim NmeId As ObjectId = PolyMeshAdd(DsRct)

                        '---Check ID
                        If NmeId.IsNull Then
                            ' PolyMeshAdd returns a null id when Type is not 1, 2 or 3, which here
                            ' means that none of the three mesh options was checked.
                            MsgBox("Mesh Creation Failed !!!", MsgBoxStyle.Exclamation, Text)
                        End If

                    End If

                    '---Draw Irregular
                ElseIf DrwPts.Checked Then

                    '---Check Projection
                    Dim AddLst As New List(Of Point3d)(TinPts)
                    ' The list constructor copies TinPts, so projecting the list leaves the stored
                    ' TIN points in source coordinates.
                    If PrjAct Then AddLst = Project.TransformPoints(SrcTxt.Text, DwgCod, AddLst)

                    '---Progress 
                    ProgressInit(ActEdt, "Plotting: ", AddLst.Count)

                    '---Go Through Geometry
                    For Each WrkPnt As Point3d In AddLst

                        '---Check Elevation
                        If CheckPoint(WrkPnt) Then

                            '---Set Geometry
                            Dim AddPnt As New Point3D(WrkPnt.X, WrkPnt.Y, WrkPnt.Z)

                            '---Construct Point
                            Dim NewPnt As New DBPoint(AddPnt)

                            '---Set Default Database
                            NewPnt.SetDatabaseDefaults(CurDbs)

                            '---Append Entity
                            BlkRec.AppendEntity(NewPnt)

                            '---Start Transaction
                            WrkTrn.AddNewlyCreatedDBObject(NewPnt, True)

                            '---Add to List
                            ObjLst.Add(NewPnt.ObjectId)

                        End If

                        '---Check Show
                        If ShoAct Then DoEvents()

                        '---Bump Progress 
                        ProgressBump(ActEdt)

                    Next

                    '---Progress Stop
                    ProgressStop(ActEdt)

                    '---Check Face Entity
                ElseIf DrwFac.Checked Then

                    '---Draw Triangles
                    For Pnt As UInteger = 0 To TinHed.NumTri - 1

                        '---Get Points
                        Dim Pnt1 As Point3d = TinPts(TinLnk(Pnt).Id1)
                        Dim Pnt2 As Point3d = TinPts(TinLnk(Pnt).Id2)
                        Dim Pnt3 As Point3d = TinPts(TinLnk(Pnt).Id3)

                        '---Check Projection
                        If PrjAct Then
                            ' Vertices are projected per triangle, so a vertex shared by several
                            ' triangles is transformed once for each of them.
                            Pnt1 = Project.TransformPoint(SrcTxt.Text, DwgCod, Pnt1)
                            Pnt2 = Project.TransformPoint(SrcTxt.Text, DwgCod, Pnt2)
                            Pnt3 = Project.TransformPoint(SrcTxt.Text, DwgCod, Pnt3)
                        End If

                        '---Set Fourth Point
                        Dim Pnt4 As Point3d = Pnt3

                        '---Check All Points
                        If CheckPoint(Pnt1) AndAlso CheckPoint(Pnt2) AndAlso _
                           CheckPoint(Pnt3) AndAlso CheckPoint(Pnt4) Then

                            '---Assign Points
                            Dim AddPt1 As New Point3d(Pnt1.X, Pnt1.Y, Pnt1.Z)
                            Dim AddPt2 As New Point3d(Pnt2.X, Pnt2.Y, Pnt2.Z)
                            Dim AddPt3 As New Point3d(Pnt3.X, Pnt3.Y, Pnt3.Z)
                            ' Pnt4 was copied from Pnt3 before the checks, and CheckPoint rescales
                            ' each copy once, so the third and fourth corners remain identical.
                            Dim AddPt4 As New Point3d(Pnt4.X, Pnt4.Y, Pnt4.Z)

                            '---Create Face
                            Dim NewFac As New Face(AddPt1, AddPt2, AddPt3, AddPt4, True, True, True, True)
                            ' Repeating the third corner gives a triangular 3D face; its colour
                            ' follows the layer and all its edges are visible.
                            NewFac.ColorIndex = ColorByLayer

                            '---Add to Drawing
                            BlkRec.AppendEntity(NewFac)

                            '---Start Transaction
                            WrkTrn.AddNewlyCreatedDBObject(NewFac, True)

                            '---Add to List
                            ObjLst.Add(NewFac.ObjectId)

                        End If

                    Next

                ElseIf DrwSdm.Checked Then

                    '---Draw TIN as Subdivition Mesh

                    '---Create Point Collection
                    Dim SdmPnt As New List(Of Point3D)

                    '---Create Indexes
                    Dim SdmInd As New Int32Collection

                    '---Draw Triangles, adding vertices if necessary.
                    For Pnt As UInteger = 0 To TinHed.NumTri - 1

                        '---Get Points
                        Dim Pnt1 As Point3d = TinPts(TinLnk(Pnt).Id1)
                        Dim Pnt2 As Point3d = TinPts(TinLnk(Pnt).Id2)
                        Dim Pnt3 As Point3d = TinPts(TinLnk(Pnt).Id3)

                        '---Check Projection
                        If PrjAct Then
                            ' Triangle vertices are projected one at a time before they are added
                            ' to the shared vertex list.
                            Pnt1 = Project.TransformPoint(SrcTxt.Text, DwgCod, Pnt1)
                            Pnt2 = Project.TransformPoint(SrcTxt.Text, DwgCod, Pnt2)
                            Pnt3 = Project.TransformPoint(SrcTxt.Text, DwgCod, Pnt3)
                        End If

                        '---Add Points
                        CheckAdd(SdmPnt, Pnt1)
                        ' CheckAdd is called for all three vertices before the triangle is tested
                        ' against the boundary and limits.
                        CheckAdd(SdmPnt, Pnt2)
                        CheckAdd(SdmPnt, Pnt3)

                        '---Check All Points
                        ' The parentheses pass copies, so the lookup below uses the vertices as they were added.
                        If CheckPoint((Pnt1)) AndAlso CheckPoint((Pnt2)) AndAlso CheckPoint((Pnt3)) Then

                            '---Set the Indexes for the Triangle
                            Dim In0, In1, In2 As Integer
                            ' IndexOf returns the position of the first stored point equal to the
                            ' vertex, so a vertex shared by triangles maps to one index, and -1
                            ' skips the triangle.
                            In0 = SdmPnt.IndexOf(Pnt1)
                            In1 = SdmPnt.IndexOf(Pnt2)
                            In2 = SdmPnt.IndexOf(Pnt3)

                            '---Check Indexes.
                            If In0 > -1 AndAlso In1 > -1 AndAlso In2 > -1 Then

                                '---Add the triangle to indexes.
                                SdmInd.Add(3)
                                ' SetSubDMesh expects a face list of a vertex count followed by
                                ' that many point indices, for example 3, 12, 40, 41 for one
                                ' triangle; the mesh below is created at subdivision level 0.
                                SdmInd.Add(In0)
                                SdmInd.Add(In1)
                                SdmInd.Add(In2)

                            End If

                        End If

                    Next

                    '---Create Mesh
                    Dim NewSdm As New SubDMesh()

                    '---Set Database
                    NewSdm.SetDatabaseDefaults()

                    '---Update Faces
                    NewSdm.SetSubDMesh(SupExtPntCollection.ToCollection(SdmPnt), SdmInd, 0)

                    '---Add to Drawing
                    BlkRec.AppendEntity(NewSdm)

                    '---Start Transaction
                    WrkTrn.AddNewlyCreatedDBObject(NewSdm, True)

                End If

                '---Check Grouping
                If GrpRes.Checked And ObjLst.Count > 0 Then

                    '---Initial Key
                    Dim WrkKey As String = "PLOTSURF_" & DotNetSupp.DateTimeKey(Nothing)

                    '---Add Group
                    Dim IdsDic As DBDictionary = CType(CurDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite), DBDictionary)

                    '---Already There?
                    If Not IdsDic.Contains(WrkKey) Then

                        '---Create Group
                        Dim IdsGrp As New Group("Added: " & Format(Now, ""), True)

                        '---Add to Dictionary
                        IdsDic.SetAt(WrkKey, IdsGrp)

                        '---Add to Transaction
                        WrkTrn.AddNewlyCreatedDBObject(IdsGrp, True)

                        '---Add Entities
                        IdsGrp.Append(SupExtObjectId.ToCollection(ObjLst))

                    End If

                End If

            End If

            '---Boundaries
            If DrwExt.Checked Then

                If TypGrd.Checked Then

                Else

                    '---Check Edge List
                    If TinHed.NumEdg = 0 Then ComSurFileIO.TinEdgeSet(TinHed, TinEdg, TinLnk)

                    '---Get Border Points
                    Dim SrcPts As Point3d() = Nothing
                    ' TinGetBorder returns the outline as an ordered array through SrcPts, which
                    ' is then projected and written into a closed polyline.
                    TinGetBorder(TinHed, TinEdg, TinLnk, TinPts, SrcPts)

                    '---Check Projection
                    If PrjAct Then SrcPts = Project.TransformPoints(SrcTxt.Text, DwgCod, New List(Of Point3d)(SrcPts)).ToArray

                    '---Dimension
                    Dim WrkObj As New Polyline(SrcPts.Length)

                    '---Set Default Database
                    WrkObj.SetDatabaseDefaults()

                    '---Set Color
                    WrkObj.ColorIndex = ColorByLayer

                    '---Set Closed
                    WrkObj.Closed = True

                    '---Add Vertices
                    For i As Integer = 0 To SrcPts.Length - 1
                        ' Each vertex is inserted at the next index with zero bulge and zero
                        ' widths, giving straight segments, and To2D supplies a 2D point because
                        ' polyline vertices are 2D.
                        WrkObj.AddVertexAt(i, SupExtPoint3d.To2D(SrcPts(i)), 0, 0, 0)
                    Next

                    '---Append Entity
                    BlkRec.AppendEntity(WrkObj)

                    '---Start Transaction
                    WrkTrn.AddNewlyCreatedDBObject(WrkObj, True)

                End If

            End If

            '---Commit Transaction
            WrkTrn.Commit()

        End Using

        '---Show
        EchoString(ActEdt, "DS> Generating Geometry ... " & Now.Subtract(SttTim).TotalSeconds.ToString("0.000 Seconds"), True)
        ' Reports the seconds elapsed since SttTim to three decimals, then yields so the message
        ' shows before the form closes.
        DoEvents()

        '---Close Form
        Me.Close()

    End Sub

#End Region

#Region " Checks "
    ''' <summary>
    ''' Decides whether a vertex may be drawn and, when it passes, rescales its Z in place through
    ''' ByRef. The tests run in order (grid null marker, boundary polygon, elevation range), each
    ''' only if the one before passed.
    ''' </summary>
    Private Function CheckPoint(ByRef PrcPnt As Point3D) As Boolean

        CheckPoint = True

        ' The null marker applies only while the grid type is selected; TIN vertices skip this
        ' test.
        If TypGrd.Checked And PrcPnt.Z = GrdHed.NulVal Then CheckPoint = False

        ' Runs only after a rectangle or object boundary was set, and the extents of BndPts are
        ' computed again on every call.
        If CheckPoint AndAlso BndAct Then CheckPoint = PntInPoly(PrcPnt, SupExtPoint3d.Extents(BndPts), BndPts, False)

        ' The range is inclusive, so a Z equal to ElvMin or ElvMax passes.
        If CheckPoint AndAlso ElvChk Then
            If PrcPnt.Z < ElvMin OrElse PrcPnt.Z > ElvMax Then CheckPoint = False
        End If

        ' Rescales Z about VerBot as VerBot + (Z - VerBot) × VerFac; for example VerBot 100,
        ' VerFac 2 and Z 110 give 120, while a Z at VerBot is unchanged.
        If CheckPoint AndAlso VerFac <> 1 Then SetElevAbsolute(PrcPnt, VerBot + (PrcPnt.Z - VerBot) * VerFac)

    End Function

#End Region

#Region " Draw Action"

    ''' <summary>
    ''' Keeps the form consistent with the draw type: the grid mesh branch never calls CheckPoint
    ''' and no mesh branch collects ids for grouping. So for mesh options the limits are cleared,
    ''' grouping is disabled and null cells are forced to the base elevation.
    ''' </summary>
    Private Sub DrawOptionChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrwPts.Click, DrwFac.Click, _
                DrwPgm.Click, DrwPfm.Click, DrwSdm.Click

        If DrwPgm.Checked Or DrwPfm.Checked Or DrwSdm.Checked Then

            LimMin.Text = ""
            LimMax.Text = ""
            LimTyp.Text = ""

            LimFrm.Enabled = False
            GrpRes.Enabled = False
            ' Forced on so every grid cell has an elevation before mesh vertices are taken from
            ' GrdDat.
            PltNul.Checked = True
            PltNul.Enabled = False

        Else

            ' Point and face output do go through CheckPoint and collect ids, so limits, grouping
            ' and the choice on null cells are offered again.
            LimFrm.Enabled = True
            GrpRes.Enabled = True
            PltNul.Checked = False
            PltNul.Enabled = True

        End If

    End Sub

#End Region

#Region " Extension"

    ''' <summary>
    ''' All three extents buttons go through ExtProcess with a one-letter command: D draws, S shows,
    ''' Z zooms.
    ''' </summary>
    Private Sub ExtDrw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtDrw.Click
        ExtProcess("D")
    End Sub

    Private Sub ExtSho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtSho.Click
        ExtProcess("S")
    End Sub

    Private Sub ExtZom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtZom.Click
        ExtProcess("Z")
    End Sub

#End Region

#Region " File Selection"

    ''' <summary>
    ''' Shows the description Project.WktInfo gives for the file's coordinate system, and only if
    ''' that text is valid.
    ''' </summary>
    Private Sub FilSys_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilSys.Click

        '---Check File Code
        Dim SysNam As String = Project.WktInfo(FilCod)

        '---Check For Name
        If IsValid(SysNam) Then MsgBox(SysNam, MsgBoxStyle.Information, "MapWorks")

    End Sub

#End Region

#Region " Limit Actions"

    ''' <summary>
    ''' Sets BndPts and BndAct from the chosen limit type, hiding the form while the user picks in
    ''' the drawing and showing it again afterwards; a cancelled or invalid pick sets the combo back
    ''' to None.
    ''' </summary>
    Private Sub LimTyp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LimTyp.SelectedIndexChanged

        '---Get Change
        If LimTyp.Text = "None" Then

            '---Disable Bound
            BndAct = False

        Else

            '---Hide Form
            Hide()

            '---Select
            Select Case LimTyp.Text

                ' Takes two picks, with the second rubber-banded from the first by GetCorner; both
                ' corners go into an Extents3d from which Points2D builds the boundary.
                Case "Rectangle"

                    '---Hide Form
                    FormHide(ActEdt, Me, False)

                    '---Set Point Options
                    Dim LLC As New PromptPointOptions(vbCrLf & "DS> Lower Left Corner:")

                    '---Get Corner
                    Dim LLP As PromptPointResult = ActEdt.GetPoint(LLC)

                    '---Check Status
                    If LLP.Status = PromptStatus.OK Then

                        '---Get Corner
                        Dim URC As New PromptCornerOptions(vbCrLf & "DS> Upper Right Corner:", LLP.Value)

                        '---Set Base Point
                        URC.BasePoint = LLP.Value

                        '---Set Corner
                        Dim URP As PromptPointResult = ActEdt.GetCorner(URC)

                        '---Look for Window Zoom
                        If URP.Status = PromptStatus.OK Then

                            '---Set Extents
                            Dim QckExt As New Extents3d
                            QckExt.AddPoint(LLP.Value)
                            ' The second pick is added to the same extents, so both corners bound
                            ' the rectangle passed to Points2D.
                            QckExt.AddPoint(URP.Value)

                            '---Get Points
                            BndPts = Points2D(QckExt)

                            '---Set Activity
                            BndAct = True

                        Else

                            '---Disable Bound
                            LimTyp.Text = "None"

                        End If

                    Else

                        '---Disable Bound
                        LimTyp.Text = "None"

                    End If

                    '---Show Form
                    FormShow(ActEdt, Me, False)

                ' Takes the boundary from any selected entity, reading its points inside a
                ' transaction; fewer than three points cannot enclose an area, so such a pick is
                ' refused.
                Case "Object"

                    '---Get Boundary Object Option
                    Dim CrvOpt As New PromptEntityOptions(vbLf & "DS> Select Boundary Object:")
                    CrvOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
                    Dim CrvRes As PromptEntityResult = ActEdt.GetEntity(CrvOpt)

                    '---Look for Object
                    If CrvRes.Status = PromptStatus.OK Then

                        '---Start Transaction
                        Using CurTrn As Transaction = ActDbs.TransactionManager.StartTransaction

                            '---Get Entity
                            Dim CrvEnt As Entity = CrvRes.ObjectId.GetObject(OpenMode.ForRead)

                            '---Get Points
                            Dim TmpPts As List(Of Point3d) = SupExtEntity.Points(CrvEnt, -1)

                            '---Ensure Valid Region
                            If TmpPts.Count > 2 Then

                                '---Set Points
                                BndPts = TmpPts

                                '---Set Activity
                                BndAct = True

                            Else

                                '---Error Message
                                MsgBox("Invalid Selection", MsgBoxStyle.Exclamation, Text)

                                '---Disable Bound
                                LimTyp.Text = "None"

                            End If

                            '---Commit Transaction
                            CurTrn.Commit()

                        End Using

                    Else

                        '---Disable Bound
                        LimTyp.Text = "None"

                    End If

            End Select

            '---Show 
            Show()

        End If

    End Sub

#End Region

#Region "  Load Form"

    ''' <summary>
    ''' Saves every draw and option checkbox under ObjKey, and MainForm_Load restores them the next
    ''' time the form opens.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        '---Save Settings
        RegPutValue("MapWorks", ObjKey, "DrwPts", DrwPts.Checked)
        RegPutValue("MapWorks", ObjKey, "DrwFac", DrwFac.Checked)
        RegPutValue("MapWorks", ObjKey, "DrwPgm", DrwPgm.Checked)
        RegPutValue("MapWorks", ObjKey, "DrwPfm", DrwPfm.Checked)
        RegPutValue("MapWorks", ObjKey, "DrwSdm", DrwSdm.Checked)
        RegPutValue("MapWorks", ObjKey, "GrpRes", GrpRes.Checked)
        RegPutValue("MapWorks", ObjKey, "ZomRes", ZomRes.Checked)
        RegPutValue("MapWorks", ObjKey, "DrwInt", DrwInt.Checked)
        RegPutValue("MapWorks", ObjKey, "DrwExt", DrwExt.Checked)
        RegPutValue("MapWorks", ObjKey, "PltNul", PltNul.Checked)
        RegPutValue("MapWorks", ObjKey, "SysEvt", SysEvt.Checked)

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '---Check for Dark Theme
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)

        '---Check for Debugger
        If Not System.Diagnostics.Debugger.IsAttached Then Text = "MapWorks " & Text

        '---Get Settings
        DrwPts.Checked = CType(RegGetValue("MapWorks", ObjKey, "DrwPts", False), Boolean)
        ' When nothing has been saved, faces, zoom and interior drawing start on and every other
        ' option starts off.
        DrwFac.Checked = CType(RegGetValue("MapWorks", ObjKey, "DrwFac", True), Boolean)
        DrwPgm.Checked = CType(RegGetValue("MapWorks", ObjKey, "DrwPgm", False), Boolean)
        DrwPfm.Checked = CType(RegGetValue("MapWorks", ObjKey, "DrwPfm", False), Boolean)
        DrwSdm.Checked = CType(RegGetValue("MapWorks", ObjKey, "DrwSdm", False), Boolean)
        GrpRes.Checked = CType(RegGetValue("MapWorks", ObjKey, "GrpRes", False), Boolean)
        ZomRes.Checked = CType(RegGetValue("MapWorks", ObjKey, "ZomRes", True), Boolean)
        DrwInt.Checked = CType(RegGetValue("MapWorks", ObjKey, "DrwInt", True), Boolean)
        DrwExt.Checked = CType(RegGetValue("MapWorks", ObjKey, "DrwExt", False), Boolean)
        PltNul.Checked = CType(RegGetValue("MapWorks", ObjKey, "PltNul", False), Boolean)
        SysEvt.Checked = CType(RegGetValue("MapWorks", ObjKey, "SysEvt", False), Boolean)

        '---Limit Types
        LimTyp.Items.Add("None")
        LimTyp.Items.Add("Object")
        LimTyp.Items.Add("Rectangle")
        ' Selecting index 0 raises LimTyp's change handler with None, so BndAct starts off.
        LimTyp.SelectedIndex = 0

        '---Set Vertical Exaggeration Combo
        VerExg.Items.Add("1.0")
        ' Two more preset factors besides 1.0; Accept_Click reads whatever text VerExg holds.
        VerExg.Items.Add(Format(0.304800609601219240, FormatStr(16, False)))
        VerExg.Items.Add(Format(3.280833333333333333, FormatStr(16, False)))

        '---Get Drawing System
        DwgCod = Project.DwgCodeGet

        '---Check for Undefined
        If Not IsValid(DwgCod) Then
            ' Without a drawing system no projection can take place, so the source system controls
            ' are disabled.
            SrcLbl.Enabled = False
            SrcTxt.Enabled = False
            SrcSel.Enabled = False
        End If

        '---Setup Results Table
        ResGrd.CurrentCell = Nothing

        '---Disable Information
        FilSys.Enabled = False

    End Sub

#End Region

#Region " Help"

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

#End Region

#Region " Source"

    ''' <summary>
    ''' Passes the current numeric code to Project.SelectSystem, or -1 when SrcTxt is empty or not
    ''' numeric, and stores the code it returns; a negative result leaves SrcTxt unchanged.
    ''' </summary>
    Private Sub SrcSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrcSel.Click

        '---Initialize Source Coordinate System
        Dim CurCde As Integer = -1

        '---Check for Valid Source Transformation
        If IsValid(SrcTxt.Text) Then

            '---Check for Numeric Code
            If IsNumeric(SrcTxt.Text) Then CurCde = CLng(SrcTxt.Text)

        End If

        '---Get the New Coordinate System
        Dim NewCde As Integer = Project.SelectSystem(CurCde)

        '---Check for New Coordinate System
        If NewCde > -1 Then SrcTxt.Text = NewCde.ToString

    End Sub

#End Region

#Region " Execute"

    ''' <summary>
    ''' The rectangle uses MinPnt and MaxPnt, projected to the drawing system when a source system is set.
    ''' </summary>
    Private Sub ExtProcess(ByVal ProCmd As String)

        ' Working copies leave MinPnt and MaxPnt untouched here, whereas Accept_Click overwrites
        ' them with projected values.
        Dim DspPt1 As Point3D
        Dim DspPt3 As Point3D

        '---Set Initial Points
        Dim TmpPt1 As Point3D = MinPnt
        Dim TmpPt3 As Point3D = MaxPnt

        '---Check Projection Enabled
        If IsValid(SrcTxt.Text) AndAlso IsValid(DwgCod) Then

            '---Translate Coordinates
            TmpPt1 = Project.TransformPoint(SrcTxt.Text, DwgCod, TmpPt1)
            TmpPt3 = Project.TransformPoint(SrcTxt.Text, DwgCod, TmpPt3)

        End If

        '---Begin Transaction
        Select Case ProCmd

            ' D adds a permanent closed rectangle to model space in its own transaction, with its
            ' colour following the layer.
            Case "D"

                Using CurTrn As Transaction = ActDbs.TransactionManager.StartTransaction

                    '---Get Model Space Record
                    Dim CurBlk As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

                    '---Add Polyline
                    Dim NewPln As New Polyline(4)

                    '---Set Default
                    NewPln.SetDatabaseDefaults()

                    '---Initial Color
                    NewPln.ColorIndex = ColorByLayer

                    '---Set Closed
                    NewPln.Closed = True

                    '---Add Vertices
                    NewPln.AddVertexAt(0, New Point2D(TmpPt1.X, TmpPt1.Y), 0, 0, 0)
                    ' Corners go min, (minX, maxY), max, (maxX, minY), tracing the rectangle
                    ' without crossing; for example (0,0) and (10,5) give (0,0), (0,5), (10,5),
                    ' (10,0).
                    NewPln.AddVertexAt(1, New Point2D(TmpPt1.X, TmpPt3.Y), 0, 0, 0)
                    NewPln.AddVertexAt(2, New Point2D(TmpPt3.X, TmpPt3.Y), 0, 0, 0)
                    NewPln.AddVertexAt(3, New Point2D(TmpPt3.X, TmpPt1.Y), 0, 0, 0)

                    '---Append Entity
                    CurBlk.AppendEntity(NewPln)

                    '---Start Transaction
                    CurTrn.AddNewlyCreatedDBObject(NewPln, True)

                    '---Commit
                    CurTrn.Commit()

                End Using

            ' S traces the same four sides with GrDraw at Z 0 instead of adding an entity, then
            ' refreshes the screen.
            Case "S"

                '---Draw Border
                GrDraw(New Point3d(TmpPt1.X, TmpPt1.Y, 0), New Point3d(TmpPt1.X, TmpPt3.Y, 0), 1, True)
                GrDraw(New Point3d(TmpPt1.X, TmpPt3.Y, 0), New Point3d(TmpPt3.X, TmpPt3.Y, 0), 1, True)
                GrDraw(New Point3d(TmpPt3.X, TmpPt3.Y, 0), New Point3d(TmpPt3.X, TmpPt1.Y, 0), 1, True)
                GrDraw(New Point3d(TmpPt3.X, TmpPt1.Y, 0), New Point3d(TmpPt1.X, TmpPt1.Y, 0), 1, True)

                '---Update Display
                ActEdt.UpdateScreen()

            ' Z zooms to the rectangle with the same 0.1 argument that Accept_Click passes to
            ' ZoomWindow.
            Case "Z"

                '---Zoom
                ZoomWindow(ActEdt, TmpPt1, TmpPt3, 0.1)

        End Select

    End Sub

#End Region

#Region " Polymesh"

    ''' <summary>
    ''' Builds one mesh entity in model space from a DsRectMesh and returns its id, or ObjectId.Null
    ''' when Type is not 1, 2 or 3. It opens no transaction of its own and uses the top one, so it
    ''' must run while a transaction is open, as it does inside Accept_Click. Type 1 passes all
    ''' vertices row by row to a simple PolygonMesh of RowCnt by ColCnt, open in both directions.
    ''' </summary>
    Private Function PolyMeshAdd(ByVal WrkDat As DsRectMesh) As ObjectId

        '---Initialize Return ID
        Dim RetId As ObjectId = ObjectId.Null

        '---Get the Manager
        Dim TrnMgr As Transaction = ActDbs.TransactionManager.TopTransaction

        '---Get the Model Record
        Dim MdlRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

        '---Check Polymeshes
        If WrkDat.Type = 1 Then

            '---Dimension Temporary Point Collection
            Dim TmpPts As New Point3dCollection

            '---Go Through Rows
            For i As Integer = 0 To WrkDat.RowCnt - 1

                '---Go Through Colums
                For j As Integer = 0 To WrkDat.ColCnt - 1

                    '---Add Points
                    TmpPts.Add(WrkDat.PntArr(i, j))

                Next

            Next

            '---Dimension Mesh
            Dim PgmNew As New PolygonMesh(PolyMeshType.SimpleMesh, WrkDat.RowCnt, WrkDat.ColCnt, TmpPts, False, False)

            '---Set Database
            PgmNew.SetDatabaseDefaults()

            '---Add to Drawing
            MdlRec.AppendEntity(PgmNew)

            '---Start Transaction
            TrnMgr.AddNewlyCreatedDBObject(PgmNew, True)

            '---Set ID
            RetId = PgmNew.ObjectId

        ElseIf WrkDat.Type = 2 Then

            '---Dimension Mesh
            Dim PfmNew As New PolyFaceMesh

            '---Set Database Defaults
            PfmNew.SetDatabaseDefaults()

            '---Add to Drawing
            MdlRec.AppendEntity(PfmNew)

            '---Start Transaction
            TrnMgr.AddNewlyCreatedDBObject(PfmNew, True)

            '---Dimension Vertex
            Dim NewVtx As PolyFaceMeshVertex

            '---Add Vertices
            For i As Integer = 0 To WrkDat.RowCnt - 1

                '---Go Through Colums
                For j As Integer = 0 To WrkDat.ColCnt - 1

                    '---Dimension and Add Vertex
                    NewVtx = New PolyFaceMeshVertex(WrkDat.PntArr(i, j))
                    ' The polyface mesh was appended to model space and the transaction before any
                    ' vertex, because it must be in the database to accept vertices; each vertex
                    ' is then registered with the transaction too.
                    PfmNew.AppendVertex(NewVtx)

                    '---Start Transaction
                    TrnMgr.AddNewlyCreatedDBObject(NewVtx, True)

                Next

            Next

            '---Set First Point
            Dim ResPt1 As Integer = 1

            '---Set Second Point
            Dim ResPt2 As Integer = WrkDat.ColCnt + 1

            '---Dimension Vertex
            Dim NewFac As FaceRecord

            '---Add Interior Points
            For i As Integer = 0 To WrkDat.RowCnt - 2

                '---Go Through Columns
                For j As Integer = 0 To WrkDat.ColCnt - 2

                    '---Current Row Vertices
                    Dim Pt1 As Integer = ResPt1 + j + 0
                    ' Face records use 1-based vertex numbers; ResPt1 is the first vertex of row i
                    ' and ResPt2 the first of row i+1, so with ColCnt 3 the first cell gives 1, 2,
                    ' 5, 4.
                    Dim Pt2 As Integer = ResPt1 + j + 1

                    '---Next Row Vertices
                    Dim Pt4 As Integer = ResPt2 + j + 0
                    Dim Pt3 As Integer = ResPt2 + j + 1

                    '---Add Face
                    NewFac = New FaceRecord(Pt1, Pt2, Pt3, Pt4)
                    ' The corners 1, 2, 3, 4 walk the cell's perimeter: along row i, across to row
                    ' i+1, then back along it.
                    PfmNew.AppendFaceRecord(NewFac)

                    '---Start Transaction
                    TrnMgr.AddNewlyCreatedDBObject(NewFac, True)

                Next

                '---Increment Points
                ResPt1 += WrkDat.ColCnt
                ' Moving both row starts on by ColCnt steps to the next pair of rows; the inner
                ' loop stops at ColCnt-2, giving one face per cell and (RowCnt-1)×(ColCnt-1) faces
                ' in all.
                ResPt2 += WrkDat.ColCnt

            Next

            '---Set ID
            RetId = PfmNew.ObjectId

        ElseIf WrkDat.Type = 3 Then

            '---Dimension Point Collection
            Dim SdmPts As New Point3dCollection

            '---Dimension Indexes
            Dim InxLst As New Int32Collection

            '---Go Through Rows
            For i As Integer = 0 To WrkDat.RowCnt - 1

                '---Go Through Columns
                For j As Integer = 0 To WrkDat.ColCnt - 1

                    '---Add Points
                    SdmPts.Add(WrkDat.PntArr(i, j))

                Next

            Next

            '---Set Sources
            Dim Pt1 As Integer = 0
            ' Subdivision mesh indices are 0-based positions in SdmPts, unlike the 1-based face
            ' records of the polyface branch.
            Dim Pt2 As Integer = 0
            Dim Pt3 As Integer = 0
            Dim Pt4 As Integer = 0

            '---Set Continuation Points
            Dim Pt1Con As Integer = 0
            ' Pt1Con and Pt2Con hold the first index of rows i and i+1 and advance by ColCnt after
            ' each row.
            Dim Pt2Con As Integer = WrkDat.ColCnt

            '---Go Through Rows
            For i As Integer = 0 To WrkDat.RowCnt - 2

                '---Go Through Columns
                For j As Integer = 0 To WrkDat.ColCnt - 2

                    '---Set Points
                    Pt1 = Pt1Con + j + 0
                    Pt2 = Pt1Con + j + 1
                    Pt3 = Pt2Con + j + 0
                    Pt4 = Pt2Con + j + 1

                    '---Add Indexes
                    InxLst.Add(4)
                    ' Each face is 4 followed by its corners in perimeter order Pt1, Pt2, Pt4,
                    ' Pt3; with ColCnt 3 the first cell adds 4, 0, 1, 4, 3.
                    InxLst.Add(Pt1)
                    InxLst.Add(Pt2)
                    InxLst.Add(Pt4)
                    InxLst.Add(Pt3)

                Next

                '---Increment Points
                Pt1Con += WrkDat.ColCnt
                Pt2Con += WrkDat.ColCnt

            Next

            '---Construct Create Mesh
            Dim NewSdm As New SubDMesh()

            '---Set Database
            NewSdm.SetDatabaseDefaults()

            '---Update Faces
            NewSdm.SetSubDMesh(SdmPts, InxLst, 0)

            '---Add to Drawing
            MdlRec.AppendEntity(NewSdm)

            '---Start Transaction
            TrnMgr.AddNewlyCreatedDBObject(NewSdm, True)

            '---Set ID
            RetId = NewSdm.ObjectId

        End If

        Return RetId

    End Function

#End Region

#Region " Trim"

    ''' <summary>
    ''' Produces the TIN outline as one ordered point array in PrcPts. Border edges are those whose
    ''' Int flag is false, and their endpoints are kept in two parallel lists. The edges are then
    ''' chained by repeatedly attaching an unplaced edge that shares an endpoint with either end of
    ''' the chain. With fewer than three border edges, PrcPts keeps whatever was passed in.
    ''' </summary>
    Private Sub TinGetBorder(ByRef PrcHed As TinSupport.OldHeader, ByRef PrcEdg() As TinSupport.TinEdge, ByRef PrcTri() As TinSupport.TinTriangle, ByRef TmpPts() As Point3d, ByRef PrcPts() As Point3d)

        '---Check Edge List
        If PrcHed.NumEdg = 0 Then ComSurFileIO.TinEdgeSet(PrcHed, PrcEdg, PrcTri)

        '----1---- Extract Border Points

        '---Create Collection
        Dim TmpIn1 As New List(Of Point3d)
        ' TmpIn1(k) and TmpIn2(k) are the two ends of border edge k, kept in step by index.
        Dim TmpIn2 As New List(Of Point3d)

        '---Extract Border
        For i As UInteger = 0 To PrcHed.NumEdg - 1
            ' Edge ids index TmpPts, which Accept_Click fills with the TIN points in source
            ' coordinates.
            If Not PrcEdg(i).Int Then
                TmpIn1.Add(TmpPts(PrcEdg(i).Id1))
                TmpIn2.Add(TmpPts(PrcEdg(i).Id2))
            End If
        Next

        '------------------------------------
        '---2---- Connect the Border Points.
        '------------------------------------

        '---Check for At Least Three Points
        If TmpIn1.Count > 2 Then

            '------first make an array of logicals
            Dim nPt& = TmpIn1.Count 'no of points
            ' Marks(k) records that edge k has been placed in the chain, and edge 0 is marked at
            ' once as the seed.
            Dim Marks(nPt) As Boolean 'pt marked if part of an ordered line
            Dim TargetFound As Boolean
            Dim AllFound As Boolean
            Dim AllOrdrd As New List(Of Point3d) 'all ordered pts
            'add the first two unmarked pts random order
            AllOrdrd.Add(TmpIn1(0))
            ' The chain starts as edge 0 in its stored direction, from TmpIn1(0) to TmpIn2(0).
            AllOrdrd.Add(TmpIn2(0))
            Marks(0) = True 'mark the first
            ' Each pass scans for the first unplaced edge touching either end of the chain,
            ' attaches it and starts a new pass; a pass that attaches nothing ends the loop.
            Do
                TargetFound = False
                For j As UInteger = 1 To nPt - 1
                    If Not Marks(j) Then 'search for unmarked point
                        ' Four cases cover both edge directions at both chain ends, matching
                        ' within 1e-8, and in each case the edge's other endpoint is the one
                        ' added.
                        If PntEqual(AllOrdrd(AllOrdrd.Count - 1), TmpIn1(j), True, 0.00000001) Then 'Try append
                            AllOrdrd.Add(TmpIn2(j))
                            Marks(j) = True
                            TargetFound = True
                            Exit For
                        ElseIf PntEqual(AllOrdrd(0), TmpIn2(j), True, 0.00000001) Then 'Try prepend
                            ' Inserting at 0 grows the chain backwards, so the list stays in
                            ' walking order from head to tail.
                            AllOrdrd.Insert(0, TmpIn1(j))
                            Marks(j) = True
                            TargetFound = True
                            Exit For

                        ElseIf PntEqual(AllOrdrd(AllOrdrd.Count - 1), TmpIn2(j), True, 0.00000001) Then 'Try append
                            AllOrdrd.Add(TmpIn1(j))
                            Marks(j) = True
                            TargetFound = True
                            Exit For
                        ElseIf PntEqual(AllOrdrd(0), TmpIn1(j), True, 0.00000001) Then 'Try prepend
                            AllOrdrd.Insert(0, TmpIn2(j))
                            Marks(j) = True
                            TargetFound = True
                            Exit For
                        End If
                    End If 'if not marked
                Next 'target in arrays
                ' Once no edge attaches, unmarked edges that never touch this chain are left out;
                ' for a closed outline the last edge adds the starting point again at one end.
                If Not TargetFound Then AllFound = True
            Loop Until AllFound 'main loop
            'return the result
            PrcPts = AllOrdrd.ToArray
        End If

    End Sub

#End Region

End Class
