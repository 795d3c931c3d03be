Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp

Partial Public Class GridSurface
#Region "Class Variables"

    ' Variables
    Private _CurNam As String
    Private _DesStr         ' Indicates project description
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _EchRes As Boolean                         ' Echo Output
    Private _PrjCod As String                          ' Projection Code
    Private _CelWid As Double                          ' Cell Width
    Private _CelHgt As Double                          ' Cell Height
    Private _DatTim As DateTime                        ' Creation/Revision Date
    ''' <summary>
    ''' MinPoint is the position of node (0, 0). The Z values hold the elevation range.
    ''' </summary>
    Private _ExtBox As Autodesk.AutoCAD.DatabaseServices.Extents3d ' Modelspace Extents
    Private _NumRow As Integer                         ' Number of Rows
    Private _NumCol As Integer                         ' Number of Columns
    ''' <summary>
    ''' Sentinel for nodes without elevation. It is compared by exact equality throughout, so null
    ''' nodes must be written from this field itself.
    ''' </summary>
    Private _NulVal As Double                          ' Can be Null
    Private _Rotate As Double                          ' Rotation angle
    Private _LnkFil As String                          ' Linked Grid File
    ''' <summary>
    ''' Indexed (Row, Col), where rows advance in Y from MinPoint.Y and columns advance in X from
    ''' MinPoint.X.
    ''' </summary>
    Private _ElvDat(,) As Double
    Private _ValSur As Boolean                         ' Surface Validity
    Private Const GrdHdrAid = "DSMW_GRIDHEADER"    ' XData RegApp

#End Region

    ''' <summary>
    ''' Type 1 keeps nodes inside the boundary and nulls those outside it. Type 2 nulls nodes inside
    ''' it. A list of fewer than three points leaves the grid unchanged.
    ''' </summary>
    Public Sub ApplyBoundary _
        (ByVal BndPts As List(Of Point3d), _
         ByVal BndTyp As Integer)
        ' Purpose: Applies internal and external boundary types
        '
        ' Parameters: BndPts - List of boundary points
        ' BndTyp - 1= internal, 2 = external
        '
        ' Returns: none
        '
        ' Remarks: none
        '
        ' Examples: ApplyBoundary(BndLst, 1)
        '
        If IsNothing(BndPts) = False AndAlso BndPts.Count > 2 Then

            Dim PrvExt As Extents3d
            Dim PrvInt As Boolean = False
            PrvExt = SupExtPoint3d.Extents(BndPts)

            Dim PrvEas As Double
            Dim PrvNor As Double = _ExtBox.MinPoint.Y
            For Row As Integer = 0 To _NumRow - 1
                PrvEas = _ExtBox.MinPoint.X - _CelWid
                For Col As Integer = 0 To _NumCol - 1
                    PrvEas += _CelWid
                    ' Nodes already null are skipped, so boundaries only ever remove values.
                    If _ElvDat(Row, Col) <> _NulVal Then
                        Dim SkrPnt As New Point3d(PrvEas, PrvNor, 0.0#)
                        PrvInt = SupExtMath.PntInPoly(SkrPnt, PrvExt, BndPts, True)

                        ' If internal type and internal set to null
                        If BndTyp = 1 And PrvInt = False Then
                            _ElvDat(Row, Col) = _NulVal

                            ' If external type and external set to null
                        ElseIf BndTyp = 2 And PrvInt = True Then
                            _ElvDat(Row, Col) = _NulVal
                        End If
                    End If
                Next
                PrvNor += _CelHgt
            Next
        End If

    End Sub

    Public Sub ApplyBoundaries(ByVal BndCol As List(Of KeyValuePair(Of Integer, List(Of Point3d))))
        ' Purpose: Applies multiple internal and external boundary types
        '
        ' Parameters: BndCol  - Collection of boundaries
        '
        ' Returns: none
        '
        ' Remarks: The key of each boundary gives its type (1 = internal, 2 = external)
        '
        ' Examples: Srf.ApplyBoundaries(Bnds)
        '
        For Each KvpPrv In BndCol
            ' Boundaries are applied in list order. Since each only sets nodes to null, several
            ' internal boundaries leave only the nodes that lie inside all of them.
            ApplyBoundary(KvpPrv.Value, KvpPrv.Key)
        Next KvpPrv
    End Sub

    ''' <summary>
    ''' Fills every node by inverse distance weighting of the points within SrcRad. Each node scans
    ''' every point, so the cost is rows x columns x points.
    ''' </summary>
    Public Function ApplyInvDist(ByVal PntLst As List(Of Point3d), _
                                 ByVal SrcRad As Double, _
                                 Optional ByVal PowVal As Double = 1) As Boolean
        '
        ' Purpose: Applies IDW Algorithm to Grid Surface
        '
        ' Parameters: PntLst - Collection of Point3d objects
        ' SrcRad - Search Radius
        ' PowVal - Power Value
        '
        ' Returns: True or False
        '
        ' Remarks: Exact hits are given the height of the coincident point
        '
        ' Examples: Dim Res as Boolean = ApplyInvDist(Pnts, 2.0#, 2.0#)
        '
        Dim ColPnt As Double
        Dim RowPnt As Double
        Const HitTol = 0.01

        ' Initialize Variables
        Dim MinElv As Double = Double.MaxValue
        Dim MaxElv As Double = Double.MinValue

        SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Applying InvDist:", _NumRow)
        For Row As Integer = 0 To _NumRow - 1
            RowPnt = _ExtBox.MinPoint.Y + (Row * _CelHgt)
            For Col As Integer = 0 To _NumCol - 1
                ColPnt = _ExtBox.MinPoint.X + (Col * _CelWid)
                Dim SumVal As Double = 0.0#		 ' Initialize Elevation Value
                Dim SumWgt As Double = 0.0#      ' Initialize Weight
                Dim SetElv As Double = _NulVal ' Initialize Var

                ' Node positions use only MinPoint and the cell size, with node (Row, Col) at MinX
                ' + Col * CelWid, MinY + Row * CelHgt.
                For Each Pt3d As Point3d In PntLst
                    If SupExtMath.Distance(Pt3d, New Point3d(ColPnt, RowPnt, 0.0#)) <= SrcRad Then
                        ' A point within HitTol of the node in both X and Y supplies the node's
                        ' height directly, and the scan of further points stops.
                        If (Math.Abs(Pt3d.X - ColPnt) < HitTol) AndAlso _
                           (Math.Abs(Pt3d.Y - RowPnt) < HitTol) Then
                            SetElv = Pt3d.Z          ' Exact hit
                            ' SumWgt is cleared as a marker, so the weighted average below does
                            ' not replace the exact hit.
                            SumWgt = 0.0#
                            Exit For
                        Else
                            Dim DelEas As Double = Pt3d.X - ColPnt
                            Dim DelNor As Double = Pt3d.Y - RowPnt
                            Dim ChkDis As Double = (DelEas * DelEas) + (DelNor * DelNor)
                            ' Raising the squared distance to PowVal / 2 gives distance ^ PowVal
                            ' without a square root. Example: a point 2 away with power 2 gives
                            ' ChkDis 4 and InvDis 4, for a weight of 0.25.
                            Dim InvDis As Double = ChkDis ^ (PowVal / 2)
                            SumVal += (Pt3d.Z / InvDis)
                            SumWgt += (1 / InvDis)
                        End If
                    End If
                Next Pt3d

                ' Averages or Exact hits set elevation value
                If (SumWgt > 0) Then
                    SetElv = (SumVal / SumWgt)
                End If

                ' Set if found
                If (SetElv <> _NulVal) Then
                    MinElv = Math.Min(MinElv, SetElv)
                    MaxElv = Math.Max(MaxElv, SetElv)
                End If
                ' A node with no point inside SrcRad is written as NulVal, so earlier values are
                ' always overwritten.
                _ElvDat(Row, Col) = SetElv
            Next Col
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
        Next Row

        ' Cleanup
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
        ' If no node received a value, the Z range is set from Double.MaxValue and Double.MinValue
        ' as initialised.
        SupExtExtents3d.SetMinZ(_ExtBox, MinElv)
        SupExtExtents3d.SetMaxZ(_ExtBox, MaxElv)
        _DesStr = "MapWorks Inverse Distance, Power:" & PowVal.ToString
        _DatTim = Now
        _ValSur = True
        Return True
    End Function

    ''' <summary>
    ''' Writes plane heights from one triangle into the nodes it covers. It returns True when any
    ''' node was assessed inside the triangle, even if the ray missed the plane.
    ''' </summary>
    Public Function ApplyTriangle _
        (ByVal TriPt1 As Point3d, _
         ByVal TriPt2 As Point3d, _
         ByVal TriPt3 As Point3d) As Boolean
        '
        ' Purpose: Applies Triangle to Grid Surface
        '
        ' Parameters: TriPt1 - Triangle Point A
        ' TriPt2 - Triangle Point B
        ' TriPt3 - Triangle Point C
        '
        ' Returns: True or False 
        '
        ' Remarks: Used in Triangulation
        '
        ' Examples: Grid.ApplyTriangle(PntA, PntB, PntC)

        Dim SetPrc, AssPrc As Boolean
        Dim NorPnt, EasPnt As Double
        SetPrc = False

        ' Create List of Triangle Points
        Dim TriPntLst As New List(Of Point3d)({TriPt1, TriPt2, TriPt3}.ToArray)

        ' Find Extents of Grid to Interpolate Affected Area
        Dim BndBox As Autodesk.AutoCAD.DatabaseServices.Extents3d = SupExtPoint3d.Extents(TriPntLst)
        ' Lower indices round down and upper indices round up, so nodes lying on the triangle's
        ' bounding box are included.
        Dim MinRow As Integer = Row(BndBox.MinPoint.Y, -1)
        Dim MinCol As Integer = Column(BndBox.MinPoint.X, -1)
        Dim MaxRow As Integer = Row(BndBox.MaxPoint.Y, 1)
        Dim MaxCol As Integer = Column(BndBox.MaxPoint.X, 1)

        For Row As Integer = MinRow To MaxRow
            ' Are we within the Row Limits of the Grid?
            If Row >= 0 AndAlso Row < _NumRow Then
                NorPnt = _ExtBox.MinPoint.Y + (Row * _CelHgt)
                For Col As Integer = MinCol To MaxCol
                    ' Are we within the Column Limits of the Grid?
                    If Col >= 0 AndAlso Col < _NumCol Then
                        EasPnt = _ExtBox.MinPoint.X + (Col * _CelWid)
                        AssPrc = False

                        ' If proceed, assign an elevation to the Grid 
                        Dim TriSid(2) As Integer
                        Dim TstPnt As New Point3d(EasPnt, NorPnt, 0.0#)

                        TriSid(0) = SupExtPoint3d.WhichSide(TstPnt, TriPntLst(0), _
           TriPntLst(1))
                        TriSid(1) = SupExtPoint3d.WhichSide(TstPnt, TriPntLst(1), _
           TriPntLst(2))
                        TriSid(2) = SupExtPoint3d.WhichSide(TstPnt, TriPntLst(2), _
           TriPntLst(0))

                        ' Equal side results for all three edges mean the node is inside for
                        ' either winding of the triangle.
                        If TriSid(1) = TriSid(0) AndAlso _
           TriSid(2) = TriSid(0) Then
                            AssPrc = True

                        ElseIf (TriSid(0) = 0.0# OrElse _
               TriSid(1) = 0.0# OrElse _
               TriSid(2) = 0.0#) AndAlso _
               TriSid(0) * TriSid(1) >= 0 AndAlso _
               TriSid(1) * TriSid(2) >= 0 AndAlso _
               TriSid(2) * TriSid(0) >= 0 Then
                            AssPrc = True

                        End If

                        If AssPrc = True Then
                            ' Calculate Elevation
                            Dim RayPnt2 As New Point3d(EasPnt, NorPnt, 32500.0#)
                            Dim RayPnt1 As New Point3d(EasPnt, NorPnt, 32000.0#)
                            Dim PltPnt As Point3d
                            If SupExtMath.RayPlaneIntersect(RayPnt2, RayPnt1, _
               TriPntLst(0), _
               TriPntLst(1), _
               TriPntLst(2), PltPnt) > 0 Then
                                _ElvDat(Row, Col) = PltPnt.Z
                            End If
                            SetPrc = True
                        End If
                    End If
                Next Col
            End If
        Next Row

        Return SetPrc

    End Function

    ''' <summary>
    ''' Applies every triangle of TinSur to the grid. Triangle ids index into TinSur.Points, and
    ''' nodes outside every triangle keep their previous value. It always returns True.
    ''' </summary>
    Public Function ApplyTriangulation(ByVal TinSur As TinSurface) As Boolean
        ' Purpose: Applies Triangulation Algorithm to Grid Surface
        '
        ' Parameters: ByVal TinSur As TinSurface
        '
        ' Returns: True or False
        '
        ' Remarks: Used in conjunction with Triangulating, TinSurface Class
        '
        ' Examples: Dim Res as Boolean = Grid.ApplyTriangulation(Tin)
        '
        Dim TriPnt1 As Point3d
        Dim TriPnt2 As Point3d
        Dim TriPnt3 As Point3d

        Dim PntLst As List(Of Point3d) = TinSur.Points
        Dim TriLst As List(Of TinSupport.TinTriangle) = TinSur.GetTriangleIds

        SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Applying Triangulation: ", TriLst.Count)
        For Idx As Integer = 0 To TriLst.Count - 1
            TriPnt1 = PntLst(TriLst(Idx).Id1)
            TriPnt2 = PntLst(TriLst(Idx).Id2)
            TriPnt3 = PntLst(TriLst(Idx).Id3)
            ApplyTriangle(TriPnt1, TriPnt2, TriPnt3)
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
        Next
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
        UpdateBounds()
        _ValSur = True
        Return True

    End Function

    Public ReadOnly Property CelHgt() As Double
        Get
            Return _CelHgt
        End Get
    End Property

    Public ReadOnly Property CelWid() As Double
        Get
            Return _CelWid
        End Get
    End Property

    ''' <summary>
    ''' Builds contour polylines for each level in ConInt, which must be in ascending order because
    ''' only its first and last entries bound the cell test. An empty list returns an empty result.
    ''' </summary>
    Public Function Contours _
        (ByVal ConInt As List(Of Double), _
        Optional ByVal BndCol As List(Of KeyValuePair(Of Integer, List(Of Point3d))) = Nothing) As List(Of List(Of Point3d))
        '
        ' Purpose: Create a series of contours on the grid
        '
        ' Parameters: ConInt - Interval to use for contours
        ' BndCol - Optional boundaries
        '
        ' Returns: List of contours
        '
        ' Remarks: Based on a published ANSI-C contouring program
        '
        ' Examples: Dim ConLst AS List(Of List(Of Point3d)) = Grid.Contours(Ints)
        '
        ' Declare Variables
        Dim ConLst As New List(Of List(Of Point3d))  ' List of Identified Segments

        If ConInt.Count = 0 Then Return ConLst

        Dim SegStr, SegEnd As Point3d                   ' Start, End Point of Segment

        ' IsoRow holds the X of each column and IsoCol the Y of each row, so node (Row, Col) lies
        ' at (IsoRow(Col), IsoCol(Row)).
        Dim IsoRow() As Double = New Double(_NumCol - 1) {}     ' Column Segments
        For ColIdx As Integer = 0 To _NumCol - 1
            IsoRow(ColIdx) = _ExtBox.MinPoint.X + (ColIdx * _CelWid)
        Next
        Dim IsoCol() As Double = New Double(_NumRow - 1) {}     ' Row Segments
        For RowIdx As Integer = 0 To _NumRow - 1
            IsoCol(RowIdx) = _ExtBox.MinPoint.Y + (RowIdx * _CelHgt)
        Next

        Dim Crs(5) As Double                            ' Corner Quadrants
        Dim XVals(5) As Double                          ' Values for X
        Dim YVals(5) As Double                          ' Values for Y
        Dim CrsVal(5) As Integer                        ' Values for C

        ' Offsets for corners 1 to 4 are (Row, Col), (Row, Col + 1), (Row + 1, Col + 1), (Row + 1,
        ' Col). They run counter-clockwise from the minimum X and Y corner, because rows increase
        ' northward.
        Dim DelX() As Integer = New Integer(4) {}
        Dim DelY() As Integer = New Integer(4) {}
        DelX(0) = 0
        DelX(1) = 1
        DelX(2) = 1
        DelX(3) = 0
        DelY(0) = 0
        DelY(1) = 0
        DelY(2) = 1
        DelY(3) = 1

        ' The table is indexed by the sign state plus one (0..2) of corner SidNum, the centre and
        ' corner Lst. The Select Case below turns its value into a segment.
        Dim SegSet(3, 3, 3) As Integer
        SegSet(0, 0, 0) = 0
        SegSet(0, 0, 1) = 0
        SegSet(0, 0, 2) = 8
        SegSet(0, 1, 0) = 0
        SegSet(0, 1, 1) = 2
        SegSet(0, 1, 2) = 5
        SegSet(0, 2, 0) = 7
        SegSet(0, 2, 1) = 6
        SegSet(0, 2, 2) = 9
        SegSet(1, 0, 0) = 0
        SegSet(1, 0, 1) = 3
        SegSet(1, 0, 2) = 4
        SegSet(1, 1, 0) = 1
        SegSet(1, 1, 1) = 3
        SegSet(1, 1, 2) = 1
        SegSet(1, 2, 0) = 4
        SegSet(1, 2, 1) = 3
        SegSet(1, 2, 2) = 0
        SegSet(2, 0, 0) = 9
        SegSet(2, 0, 1) = 6
        SegSet(2, 0, 2) = 7
        SegSet(2, 1, 0) = 5
        SegSet(2, 1, 1) = 2
        SegSet(2, 1, 2) = 0
        SegSet(2, 2, 0) = 8
        SegSet(2, 2, 1) = 0
        SegSet(2, 2, 2) = 0

        Dim ConSul As New List(Of Segment)
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Evaluating: ", _NumRow - 1)
        For Row As Integer = _NumRow - 2 To 0 Step -1
            For Col As Integer = 0 To _NumCol - 2
                Dim CellMin As Double = Math.Min(Math.Min(_ElvDat(Row, Col), _ElvDat(Row + 1, Col)), Math.Min(_ElvDat(Row, Col + 1), _ElvDat(Row + 1, Col + 1)))
                Dim CellMax As Double = Math.Max(Math.Max(_ElvDat(Row, Col), _ElvDat(Row + 1, Col)), Math.Max(_ElvDat(Row, Col + 1), _ElvDat(Row + 1, Col + 1)))


                ' A cell is skipped when no level falls between its lowest and highest corner. It
                ' is also skipped when its minimum or maximum equals NulVal, which drops cells
                ' with a null corner as long as the null value lies below or above every real
                ' height.
                If CellMax >= ConInt(0) AndAlso CellMin <= ConInt(ConInt.Count - 1) AndAlso _
                   CellMin <> _NulVal AndAlso CellMax <> _NulVal Then
                    For ConIdx As Integer = 0 To ConInt.Count - 1
                        ' Does the contour value fall in the given cell?
                        If ConInt(ConIdx) >= CellMin AndAlso ConInt(ConIdx) < CellMax Then
                            ' Corners are filled from 4 down to 1 so that index 0, the cell
                            ' centre, is computed last as the mean of their four offsets.
                            For Crn As Integer = 4 To 0 Step -1
                                ' Find value at each corner
                                If Crn > 0 Then
                                    ' Crs stores corner height minus the level. Its sign, recorded
                                    ' in CrsVal, tells on which side of the contour the corner
                                    ' lies, and zero means the corner sits on it.
                                    Crs(Crn) = _ElvDat(Row + DelY(Crn - 1), Col + DelX(Crn - 1)) - ConInt(ConIdx)
                                    XVals(Crn) = IsoRow(Col + DelX(Crn - 1))
                                    YVals(Crn) = IsoCol(Row + DelY(Crn - 1))
                                Else
                                    Crs(0) = 0.25 * (Crs(1) + Crs(2) + Crs(3) + Crs(4))
                                    XVals(0) = 0.5 * (IsoRow(Col) + IsoRow(Col + 1))
                                    YVals(0) = 0.5 * (IsoCol(Row) + IsoCol(Row + 1))
                                End If

                                ' Find State
                                CrsVal(Crn) = 0
                                If Crs(Crn) > 0 Then
                                    CrsVal(Crn) = 1
                                ElseIf Crs(Crn) < 0 Then
                                    CrsVal(Crn) = -1
                                End If
                            Next Crn

                            ' The cell is cut into four triangles, each made of the centre (index
                            ' 0) and two neighbouring corners. Lst wraps from corner 4 back to 1.
                            For Sid As UInteger = 1 To 4
                                Dim SidNum As Integer = Sid  ' Which Side?
                                Dim Fnt As Integer = 0       ' Start Points
                                Dim Lst As Integer = (IIf(Sid <> 4, Sid + 1, 1)) ' Far point
                                Dim TriVal As Integer = SegSet(CrsVal(SidNum) + 1, CrsVal(Fnt) + 1, CrsVal(Lst) + 1)
                                ' Cases 1 to 3 join two vertices lying on the level, cases 4 to 6
                                ' run from a vertex to the opposite side, and cases 7 to 9 cross
                                ' two sides. Case 0 means the triangle holds no segment.
                                Select Case TriVal
                                    Case 1      ' 1     0 
                                        SegStr = New Point3d(XVals(SidNum), YVals(SidNum), ConInt(ConIdx))
                                        SegEnd = New Point3d(XVals(Fnt), YVals(Fnt), ConInt(ConIdx))
                                    Case 2      ' 0     2 
                                        SegStr = New Point3d(XVals(Fnt), YVals(Fnt), ConInt(ConIdx))
                                        SegEnd = New Point3d(XVals(Lst), YVals(Lst), ConInt(ConIdx))
                                    Case 3      ' 2     1 
                                        SegStr = New Point3d(XVals(Lst), YVals(Lst), ConInt(ConIdx))
                                        SegEnd = New Point3d(XVals(SidNum), YVals(SidNum), ConInt(ConIdx))
                                    Case 4      ' 1     0 
                                        SegStr = New Point3d(XVals(SidNum), YVals(SidNum), ConInt(ConIdx))
                                        ' The crossing point is where the linear offset between
                                        ' two vertices is zero: (h2 * x1 - h1 * x2) / (h2 - h1).
                                        ' Example: offsets -1 at x = 0 and 3 at x = 4 give (0 + 4)
                                        ' / 4 = 1.
                                        SegEnd = New Point3d((Crs(Lst) * XVals(Fnt) - Crs(Fnt) * XVals(Lst)) / (Crs(Lst) - Crs(Fnt)), (Crs(Lst) * YVals(Fnt) - Crs(Fnt) * YVals(Lst)) / (Crs(Lst) - Crs(Fnt)), ConInt(ConIdx))
                                    Case 5      ' 2     4 
                                        SegStr = New Point3d(XVals(Fnt), YVals(Fnt), ConInt(ConIdx))
                                        SegEnd = New Point3d((Crs(SidNum) * XVals(Lst) - Crs(Lst) * XVals(SidNum)) / (Crs(SidNum) - Crs(Lst)), (Crs(SidNum) * YVals(Lst) - Crs(Lst) * YVals(SidNum)) / (Crs(SidNum) - Crs(Lst)), ConInt(ConIdx))
                                    Case 6      ' 7     2 
                                        SegStr = New Point3d(XVals(Lst), YVals(Lst), ConInt(ConIdx))
                                        SegEnd = New Point3d((Crs(Fnt) * XVals(SidNum) - Crs(SidNum) * XVals(Fnt)) / (Crs(Fnt) - Crs(SidNum)), (Crs(Fnt) * YVals(SidNum) - Crs(SidNum) * YVals(Fnt)) / (Crs(Fnt) - Crs(SidNum)), ConInt(ConIdx))
                                    Case 7      ' 4     8 
                                        SegStr = New Point3d(((Crs(Fnt) * XVals(SidNum) - Crs(SidNum) * XVals(Fnt)) / (Crs(Fnt) - Crs(SidNum))), ((Crs(Fnt) * YVals(SidNum) - Crs(SidNum) * YVals(Fnt)) / (Crs(Fnt) - Crs(SidNum))), ConInt(ConIdx))
                                        SegEnd = New Point3d(((Crs(Lst) * XVals(Fnt) - Crs(Fnt) * XVals(Lst)) / (Crs(Lst) - Crs(Fnt))), ((Crs(Lst) * YVals(Fnt) - Crs(Fnt) * YVals(Lst)) / (Crs(Lst) - Crs(Fnt))), ConInt(ConIdx))
                                    Case 8      ' 8     4 
                                        SegStr = New Point3d(((Crs(Lst) * XVals(Fnt) - Crs(Fnt) * XVals(Lst)) / (Crs(Lst) - Crs(Fnt))), ((Crs(Lst) * YVals(Fnt) - Crs(Fnt) * YVals(Lst)) / (Crs(Lst) - Crs(Fnt))), ConInt(ConIdx))
                                        SegEnd = New Point3d(((Crs(SidNum) * XVals(Lst) - Crs(Lst) * XVals(SidNum)) / (Crs(SidNum) - Crs(Lst))), ((Crs(SidNum) * YVals(Lst) - Crs(Lst) * YVals(SidNum)) / (Crs(SidNum) - Crs(Lst))), ConInt(ConIdx))
                                    Case 9      ' 8     2 
                                        SegStr = New Point3d(((Crs(SidNum) * XVals(Lst) - Crs(Lst) * XVals(SidNum)) / (Crs(SidNum) - Crs(Lst))), ((Crs(SidNum) * YVals(Lst) - Crs(Lst) * YVals(SidNum)) / (Crs(SidNum) - Crs(Lst))), ConInt(ConIdx))
                                        SegEnd = New Point3d(((Crs(Fnt) * XVals(SidNum) - Crs(SidNum) * XVals(Fnt)) / (Crs(Fnt) - Crs(SidNum))), ((Crs(Fnt) * YVals(SidNum) - Crs(SidNum) * YVals(Fnt)) / (Crs(Fnt) - Crs(SidNum))), ConInt(ConIdx))

                                        ' Continue looking for another 
                                    Case 0
                                        Continue For

                                End Select


                                ' Add Contour Segment
                                Dim TmpSeg As New Segment
                                TmpSeg.BegPnt = SegStr
                                TmpSeg.EndPnt = SegEnd
                                TmpSeg.TagDbl = ConInt(ConIdx)
                                ConSul.Add(TmpSeg)
                            Next Sid
                        End If
                    Next
                End If
            Next Col
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
        Next Row
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt())

        ' Apply boundaries if present 
        If IsNothing(BndCol) = False AndAlso BndCol.Count > 0 Then

            ' Break segments at intersection of boundaries
            For Each KvpPrv In BndCol
                ' Segments are broken at every boundary first, so pieces on either side of a
                ' boundary line can be kept or removed separately by CleanupBounds.
                SegmentList.BreakCrossing(ConSul, KvpPrv.Value)
            Next KvpPrv

            ' Remove elements within boundaries
            SegmentList.CleanupBounds(ConSul, BndCol)

        End If

        SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Contouring: ", ConInt.Count)
        ' Sort Segment Collection by contour type - Then join segments
        For ConIdx As Integer = 0 To ConInt.Count - 1
            Dim ConVal As Double = ConInt(ConIdx)
            Dim ConSegLst As New List(Of Segment)
            For Each ConSeg As Segment In ConSul
                ' Exact equality holds because each TagDbl was copied from this same ConInt list.
                If ConSeg.TagDbl = ConVal Then
                    ConSegLst.Add(ConSeg)
                End If
            Next ConSeg
            ConLst.AddRange(SegmentList.JoinVectors(ConSegLst))
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
        Next
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt())

        Return ConLst

    End Function

    Public Property DatTim() As DateTime
        Get
            Return _DatTim
        End Get
        Set(ByVal Value As DateTime)
            _DatTim = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            ' Remove Terminator associated with AutoCAD
            Return GenStrings.StripTerminator(_DesStr.ToString).Trim
        End Get
        Set(ByVal Value As String)
            _DesStr = Value
        End Set
    End Property

    ''' <summary>
    ''' Works inside the database's top transaction, so the caller must already have one open. The
    ''' named block is reused and emptied, so existing references show the new geometry.
    ''' </summary>
    Public Function DoDrawables() As Integer
        '
        ' Purpose: Draws grid to BlockTableRecord
        '
        ' Parameters: none
        '
        ' Returns: Number of items drawn
        '
        ' Remarks: none
        '
        ' Example: Srf.DoDrawables
        '
        Dim ItmCnt As Integer = 0

        ' Define Transaction Manager 
        Dim Tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.TopTransaction

        ' Create a referenceable BlockTableRecord for the surface geometry
        Dim Btr As BlockTableRecord = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs(), _CurNam, OpenMode.ForWrite)
        If Btr Is Nothing Then
            Dim BtrId As ObjectId = SupExtDatabase.BlockAdd(SupExtDatabase.ActDbs(), _CurNam)
            Btr = DirectCast(BtrId.GetObject(OpenMode.ForWrite), BlockTableRecord)
        Else
            SupExtBlockRec.EmptyContents(Btr, Nothing)
        End If
        Btr.Comments = "MapWorks Surface Geometry Block"

        ' Draw Bounds
        If MapDefault.SurDrwBnd = True Then
            ' The corner ticks count as one item however many lines are drawn.
            Dim BndLay As ObjectId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs(), _CurNam & "_BOUNDS", 1)
            For Each PrvSeg As Segment In SupExtExtents3d.CornerTics(_ExtBox)
                Dim PrvLin As Line = DirectCast(SupExtBlockRec.AddLine( _
                       Btr, PrvSeg.BegPnt, PrvSeg.EndPnt).GetObject(OpenMode.ForWrite), Line)
                PrvLin.LayerId = BndLay
            Next PrvSeg
            ItmCnt += 1
        End If

        ' Draw Triangulation 
        If MapDefault.SurDrwTin = True Then
            Dim FacLay As ObjectId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs(), _CurNam & "_FACES", 9)
            For Each PrvQad As Quadrangle In Me.Quadrangles

                ' Create the Face
                Using TmpFac As New Face
                    TmpFac.SetDatabaseDefaults()
                    TmpFac.SetVertexAt(0, PrvQad.PointA)   ' Corner Point
                    TmpFac.SetVertexAt(1, PrvQad.PointB)   ' Corner Point
                    TmpFac.SetVertexAt(2, PrvQad.PointC)   ' Corner Point
                    TmpFac.SetVertexAt(3, PrvQad.PointD)   ' Corner Point
                    TmpFac.LayerId = FacLay
                    Btr.AppendEntity(TmpFac)
                    Tr.AddNewlyCreatedDBObject(TmpFac, True)
                    ItmCnt += 1
                End Using
            Next PrvQad
        End If

        ' Draw Contours
        If MapDefault.SurDrwCon = True Then
            Dim ConSty As Single = MapDefault.SurDrwInt
            Dim MajSty As Single = ConSty * 5.0#

            ' Compute Contour Limits and Intervals
            Dim ConLst As New List(Of Double)
            Dim ConMin As Double = GenDouble.RoundBy(_ExtBox.MinPoint.Z, -ConSty)
            Dim ConMax As Double = GenDouble.RoundBy(_ExtBox.MaxPoint.Z, ConSty)
            Dim ConVal As Double
            Dim ConInc As Double
            For ConVal = ConMin To ConMax Step ConSty
                ConLst.Add(ConVal)
            Next

            Dim MajLay As ObjectId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs(), _CurNam & "_CONTMAJ", 5)
            Dim MinLay As ObjectId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs(), _CurNam & "_CONTMIN", 8)

            ' Contour polylines do not add to ItmCnt, so a block reference is inserted only when
            ' bounds or faces were drawn.
            For Each ConLin As List(Of Point3d) In Contours(ConLst)
                Dim PrvPnt As Point3d = ConLin(0)
                Dim PntVal As Double = Math.Round(PrvPnt.Z, 3)
                ' A level is major when it is a multiple of five intervals. Example: with interval
                ' 1, level 15 mod 5 = 0 and is major, while 17 gives 2 and is minor. The 0.0001
                ' tolerance absorbs floating remainders.
                ConInc = (PntVal Mod MajSty)
                Dim ConLay As ObjectId = IIf(Math.Abs(ConInc) < 0.0001, MajLay, MinLay)

                ' Draw Polyline
                Using TmpPly As New Polyline
                    TmpPly.SetDatabaseDefaults()
                    TmpPly.LayerId = IIf(Math.Abs(ConInc) < 0.0001, MajLay, MinLay)
                    TmpPly.ColorIndex = IIf(Math.Abs(ConInc) < 0.0001, MapDefault.SurColMaj, MapDefault.SurColMin)
                    TmpPly.Elevation = PntVal
                    TmpPly.Plinegen = True
                    For Each PrvLocation As Point3d In ConLin
                        ' Vertices are flattened to 2D, and the contour height is carried by
                        ' Elevation.
                        TmpPly.AddVertexAt(TmpPly.NumberOfVertices, SupExtPoint3d.To2D(PrvLocation), 0.0#, 0.0#, 0.0#)
                    Next PrvLocation
                    Btr.AppendEntity(TmpPly)
                    Tr.AddNewlyCreatedDBObject(TmpPly, True)
                End Using
            Next
        End If

        ' If previous entities exist and the block is not yet referenced, insert block reference
        If ItmCnt > 0 AndAlso Btr.GetBlockReferenceIds(True, False).Count = 0 Then

            ' Add the Block Reference
            Dim Mst As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), OpenMode.ForWrite)

            ' Create a Reference to the Block
            Dim AcfBkr As New BlockReference(Nothing, Btr.ObjectId)
            AcfBkr.SetDatabaseDefaults()
            Mst.AppendEntity(AcfBkr)

            ' Update Transaction Manager and Cleanup
            Tr.AddNewlyCreatedDBObject(AcfBkr, True)
        End If
        Return ItmCnt

    End Function

    Public Property EchoOutput() As Boolean
        Get
            Return _EchRes
        End Get
        Set(ByVal Value As Boolean)
            _EchRes = Value
        End Set
    End Property

    ''' <summary>
    ''' Interpolates the height at a plan point. It returns -32767 outside the extents or on a
    ''' triangle with a null corner, which matches NulVal only when the grid uses the SetNull
    ''' default.
    ''' </summary>
    Public Function ElevationAt(ByVal ChkPnt As Point3d) As Double
        '
        ' Purpose: Computes elevation at a point
        '
        ' Parameters: ChkPnt - Point location
        '
        ' Returns: Elevation
        '
        ' Remarks: Interpolates on the triangles of the enclosing cell
        '
        ' Examples: Dim Elv as Double = Grid.ElevationAt(Chk)
        '
        Dim SurElv As Double = -32767

        ' Is Pnt with Grid Extents
        If SupExtExtents3d.Encloses(_ExtBox, ChkPnt, True) Then
            Dim TriCel As Triangle
            Dim TriUsd As Triangle

            Dim MinRow As Integer = Row(ChkPnt.Y, -1)
            Dim MinCol As Integer = Column(ChkPnt.X, -1)
            Dim MaxRow As Integer = Row(ChkPnt.Y, 1)
            Dim MaxCol As Integer = Column(ChkPnt.X, 1)

            ' Point is in last row of grid
            If MinRow.Equals(MaxRow) AndAlso MinCol.Equals(MaxCol) Then
                SurElv = _ElvDat(MinRow, MinCol)

                ' Point is in horizontal line
            ElseIf MinRow.Equals(MaxRow) Then
                Dim LinStr As Point3d = NodeLocation(MinRow, MinCol)
                Dim LinEnd As Point3d = NodeLocation(MinRow, MaxCol)
                If LinStr.Z <> _NulVal AndAlso LinEnd.Z <> _NulVal Then
                    SurElv = SupExtPoint3d.PntElevOnLine(LinStr, LinEnd, ChkPnt)
                End If

                ' Point is in vertical line
            ElseIf MinCol.Equals(MaxCol) Then
                Dim LinStr As Point3d = NodeLocation(MinRow, MinCol)
                Dim LinEnd As Point3d = NodeLocation(MaxRow, MinCol)
                If LinStr.Z <> _NulVal AndAlso LinEnd.Z <> _NulVal Then
                    SurElv = SupExtPoint3d.PntElevOnLine(LinStr, LinEnd, ChkPnt)
                End If

                ' Interior point in a Quadrangle
            Else
                ' A, B, C and D run from the minimum-X, minimum-Y node through north to the
                ' opposite corner and back, and the cell is split on the A-C diagonal.
                Dim CrnPntA As Point3d = NodeLocation(MinRow, MinCol)
                Dim CrnPntB As Point3d = NodeLocation(MaxRow, MinCol)
                Dim CrnPntC As Point3d = NodeLocation(MaxRow, MaxCol)
                Dim CrnPntD As Point3d = NodeLocation(MinRow, MaxCol)

                ' Create Points for Triangles
                TriCel = New Triangle(CrnPntA, CrnPntB, CrnPntC, 0)
                Dim TriAlt As New Triangle(CrnPntA, CrnPntC, CrnPntD, 0)

                ' Does the point overlay one triangle or the other ?
                TriUsd = IIf(TriCel.Encloses(ChkPnt, False), TriCel, TriAlt)

                ' Are we part of a null quadrangle
                If SupExtPoint3d.Elevations(TriUsd.Points).Contains(_NulVal) = False Then
                    Dim PltPnt As Point3d
                    Dim RayPnt2 As New Point3d(ChkPnt.X, ChkPnt.Y, 32500.0#)
                    Dim RayPnt1 As New Point3d(ChkPnt.X, ChkPnt.Y, 32000.0#)
                    If SupExtMath.RayPlaneIntersect(RayPnt2, RayPnt1, TriUsd.PointA, _
           TriUsd.PointB, TriUsd.PointC, PltPnt) > 0 Then
                        SurElv = PltPnt.Z
                    End If
                End If
            End If
        End If
        Return SurElv
    End Function

    Public Function ElevationAt(ByVal RowInd As Integer, ByVal ColInd As Integer) As Double
        '
        ' Purpose: Obtains the grid value associated with RowInd and ColInd
        '
        ' Parameters: RowInd - Row Index
        ' ColInd - Column Index
        '
        ' Returns: Elevation
        '
        ' Remarks: none
        '
        ' Examples: Dim Elv = ElevationAt(1,2)

        Dim RetVal As Double = _ElvDat(RowInd, ColInd)

        Return RetVal
    End Function

    Public ReadOnly Property Extents() As Extents3d
        Get
            Return _ExtBox
        End Get
    End Property

    ''' <summary>
    ''' Null nodes are left out, and each point carries its node height as Z.
    ''' </summary>
    Public Function GetPoints() As List(Of Point3d)

        ' Dimension collection enough to hold values
        Dim PntLst As New List(Of Point3d)

        ' Loop thru rows and columns
        Dim PntEas As Double
        Dim PntNor As Double
        For IdxR As Long = 0 To _NumRow - 1
            PntNor = _ExtBox.MinPoint.Y + (IdxR * _CelHgt)
            For IdxC As Long = 0 To _NumCol - 1
                If _ElvDat(IdxR, IdxC) <> _NulVal Then
                    PntEas = _ExtBox.MinPoint.X + (IdxC * _CelWid)
                    PntLst.Add(New Point3d(PntEas, PntNor, _ElvDat(IdxR, IdxC)))
                End If
            Next

        Next
        Return PntLst
    End Function

    Public Function GetPoints(ByVal ExtBox As Extents3d) As List(Of Point3d)

        ' Dimension collection enough to hold values
        Dim PntLst As New List(Of Point3d)

        ' Loop thru rows and columns
        Dim PntEas As Double
        Dim PntNor As Double
        For IdxR As Long = 0 To _NumRow - 1
            PntNor = _ExtBox.MinPoint.Y + (IdxR * _CelHgt)
            For IdxC As Long = 0 To _NumCol - 1
                If _ElvDat(IdxR, IdxC) <> _NulVal Then
                    PntEas = _ExtBox.MinPoint.X + (IdxC * _CelWid)
                    Dim PntNew As New Point3d(PntEas, PntNor, _ElvDat(IdxR, IdxC))
                    If SupExtExtents3d.Encloses(ExtBox, PntNew, True) = True Then
                        PntLst.Add(New Point3d(PntEas, PntNor, _ElvDat(IdxR, IdxC)))
                    End If
                End If
            Next

        Next
        Return PntLst
    End Function

    Public Function Intersection _
        (ByVal PriPnt As Point3d, _
         ByVal SecPnt As Point3d) As Point3d
        '
        ' Purpose: Obtains intersection of segment with File
        '
        ' Parameters: PriPnt - Primary Segment point
        ' SecPnt - Secondary Segment point, giving the direction from PriPnt
        '
        ' Returns: Point of Intersection, Point3d.Origin when the grid is not met
        '
        ' Remarks: The hit nearest PriPnt towards SecPnt, on the cells' triangles as ElevationAt
        ' splits them
        '
        ' Examples: Dim IntPnt = Grid.Intersection(PntA, PntB)
        '
        Dim IntPnt As Point3d = Point3d.Origin
        Dim RayVec As Vector3d = SecPnt - PriPnt
        Dim BstDst As Double = Double.MaxValue
        Dim RayPnt As Point3d
        For Each QadCel As Quadrangle In Quadrangles()
            For Each TriPnt As Point3d In {QadCel.PointB, QadCel.PointD}
                If SupExtMath.RayPlaneIntersect(PriPnt, SecPnt, QadCel.PointA, TriPnt, QadCel.PointC, RayPnt) = 1 Then
                    Dim RayDst As Double = (RayPnt - PriPnt).DotProduct(RayVec)
                    If RayDst >= 0 AndAlso RayDst < BstDst Then
                        BstDst = RayDst
                        IntPnt = RayPnt
                    End If
                End If
            Next
        Next

        Return IntPnt
    End Function

    Public Property IsValid() As Boolean
        Get
            Return _ValSur
        End Get
        Set(ByVal Value As Boolean)
            _ValSur = Value
        End Set
    End Property

    Public Function LoadFile(ByVal FilNam As String) As Boolean
        ' Purpose: Loads a grid file
        '
        ' Parameters: FilNam - Fully qualified file name
        '
        ' Returns: True or False
        '
        ' Remarks: none
        '
        ' Examples: Dim Res = Grid.LoadFile("MyGrd.Grd")
        '
        ' Initialize Values
        Dim FilPrv As Boolean
        Dim UsrHed As New GridSupport.GridHeader
        Dim UsrVal(,) As Double = Nothing
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Importing File ... ", False)
        DotNetSupp.GenSystem.DoEvents()
        FilPrv = ComSurFileIO.ReadGridFile(FilNam, UsrHed, UsrVal, False)
        ' On a failed read the grid keeps its previous header and values.
        If FilPrv = True Then
            ' Set Header Values
            HeaderGet(UsrHed)

            ' Set Elevation Values
            _ElvDat = DirectCast(UsrVal.Clone, Double(,))
            ' The cloned array holds its own doubles, so later edits here do not reach UsrVal.
            _ValSur = True
        End If
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Importing File ... Done.", True)
        DotNetSupp.GenSystem.DoEvents()
        Return FilPrv

    End Function

    Public Property LinkFile() As String
        Get
            Return _LnkFil
        End Get
        Set(ByVal Value As String)
            _LnkFil = Value
        End Set
    End Property

    Public ReadOnly Property MeanElevation() As Double
        Get
            ' Convert to a list
            Dim ElvLst As New List(Of Double)
            For RowIdx As Integer = 0 To _NumRow - 1
                For ColIdx As Integer = 0 To _NumCol - 1
                    ' Null nodes are left out of the average.
                    If _ElvDat(RowIdx, ColIdx).Equals(_NulVal) = False Then
                        ElvLst.Add(_ElvDat(RowIdx, ColIdx))
                    End If
                Next
            Next
            Return GenDouble.Average(ElvLst)
        End Get
    End Property

    'Summary: Grid Name Property
    Public Property Name() As String
        Get
            Return _CurNam
        End Get
        Set(ByVal Value As String)
            _CurNam = Value
        End Set
    End Property

    ' Summary: Null Value Property
    Public ReadOnly Property NulVal() As Double
        Get
            Return _NulVal
        End Get
    End Property

    ' Summary: Number of Columns Property
    Public ReadOnly Property NumCol() As Integer
        Get
            Return _NumCol
        End Get
    End Property

    ' Summary: Number of Rows Property
    Public ReadOnly Property NumRow() As Integer
        Get
            Return _NumRow
        End Get
    End Property

    ' Summary: Projection Code Property
    Public Property PrjCod() As String
        Get
            Return _PrjCod
        End Get
        Set(ByVal Value As String)
            _PrjCod = Value
        End Set
    End Property

    ''' <summary>
    ''' Only cells whose four corners are all non-null are returned. The corners run from the
    ''' minimum-X, minimum-Y node through north, north-east and east.
    ''' </summary>
    Public Function Quadrangles() As List(Of Quadrangle)
        Dim QadLst As New List(Of Quadrangle)  ' List of Quadrangles 

        ' Loop thru quadrangles
        Dim NorPnt As Double = _ExtBox.MinPoint.Y
        For Row As Integer = 0 To _NumRow - 2
            Dim EasPnt As Double = _ExtBox.MinPoint.X
            For Col As Integer = 0 To _NumCol - 2
                  If (_ElvDat(Row, Col) <> _NulVal) AndAlso (_ElvDat(Row + 1, Col) <> _NulVal) AndAlso (_ElvDat(Row + 1, Col + 1) <> _NulVal) AndAlso (_ElvDat(Row, Col + 1) <> _NulVal) Then
                    Dim CrnPntA As New Point3d(EasPnt, NorPnt, _ElvDat(Row, Col))
                    Dim CrnPntB As New Point3d(EasPnt, NorPnt + _CelHgt, _ElvDat(Row + 1, Col))
                    Dim CrnPntC As New Point3d(EasPnt + _CelWid, NorPnt + _CelHgt, _ElvDat(Row + 1, Col + 1))
                    Dim CrnPntD As New Point3d(EasPnt + _CelWid, NorPnt, _ElvDat(Row, Col + 1))

                    ' Add Quadrangles
                    QadLst.Add(New Quadrangle(CrnPntA, CrnPntB, CrnPntC, CrnPntD))
                End If
                EasPnt += _CelWid
            Next Col
            NorPnt += _CelHgt
        Next Row
        Return QadLst
    End Function

    Public ReadOnly Property Rotation() As Double
        Get
            Return _Rotate
        End Get
    End Property

    Public Function SaveFile(ByVal FilNam As String, Optional ByVal FilOpt As Integer = 0) As Boolean
        Dim FilSav As Boolean = False
        If _ValSur = True Then
            Dim UsrGrd As New GridFile
            With UsrGrd
                .CellHeight = _CelHgt
                .CellWidth = _CelWid
                .Creator = "AlreMex MapWorks"
                .DateTime = _DatTim
                .Description = _DesStr
                .EchoOutput = _EchRes
                .MinPoint = _ExtBox.MinPoint
                .MaxPoint = _ExtBox.MaxPoint
                .NullValue = _NulVal
                .ColumnCount = _NumCol
                .RowCount = _NumRow
                .ProjectCode = _PrjCod
                .Rotation = _Rotate
                .Elevations = _ElvDat
                .Export(FilNam, FilOpt)
            End With
            UsrGrd = Nothing
            FilSav = True
        End If
        Return FilSav
    End Function

    ''' <summary>
    ''' Requires a valid surface and a valid name. Elevations go into the Xrecord data and header
    ''' values into its XData under GrdHdrAid.
    ''' </summary>
    Public Function SaveGrid(ByVal SurNam As String) As Boolean
        ' Purpose: Save grid to drawing
        '
        ' Parameters: SurNam - Name of grid
        '
        ' Returns: True or False
        '
        ' Remarks: Grid values are stored in an Xrecord, header values in its XData
        '
        ' Examples: Grid.SaveGrid("TstGrd")
        '
        Dim SavPrc As Boolean = False

        ' Verify Validity of Surface and Name
        If _ValSur = True And GenStrings.IsValid(SurNam) Then
            ' Obtain Start Time
            Dim SavBeg As Date = Now
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Saving GRID in Drawing ... ", False)
            DotNetSupp.GenSystem.DoEvents()

            ' Embed Grid Information inside a new Xrecord
            Dim ResBuf As New ResultBuffer
            With ResBuf

                ' Add Header Info' for easier access
                .Add(New TypedValue(DxfCode.ExtendedDataRegAppName, GrdHdrAid))
                ' Readers must take the XData in this order: version, description, projection
                ' code, date as yyyyMMddHHmmss, minimum X Y Z, maximum X Y Z, rows, columns, cell
                ' width, cell height, rotation and null value.
                .Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "1.0"))
                .Add(New TypedValue(DxfCode.ExtendedDataAsciiString, _DesStr.Trim))
                .Add(New TypedValue(DxfCode.ExtendedDataAsciiString, _PrjCod))
                .Add(New TypedValue(DxfCode.ExtendedDataAsciiString, _DatTim.ToString("yyyyMMddHHmmss")))
                .Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MinPoint.X))
                .Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MinPoint.Y))
                .Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MinPoint.Z))
                .Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MaxPoint.X))
                .Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MaxPoint.Y))
                .Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MaxPoint.Z))
                .Add(New TypedValue(DxfCode.ExtendedDataInteger32, _NumRow))
                .Add(New TypedValue(DxfCode.ExtendedDataInteger32, _NumCol))
                .Add(New TypedValue(DxfCode.ExtendedDataReal, _CelWid))
                .Add(New TypedValue(DxfCode.ExtendedDataReal, _CelHgt))
                .Add(New TypedValue(DxfCode.ExtendedDataReal, _Rotate))
                .Add(New TypedValue(DxfCode.ExtendedDataReal, _NulVal))
            End With

            ' Add grid results to a list buffer
            Dim GrdCnt As Integer = (_NumRow * NumCol)
            Dim ResLst As New List(Of TypedValue)(GrdCnt)
            With ResLst

                ' Dimension list and Add grid values on a column wise basis
                .Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "GRDDAT1"))
                ' After the GRDDAT1 marker, values run row by row from row 0, with columns
                ' ascending within each row, giving NumRow * NumCol values.
                For RowIdx As Integer = 0 To _NumRow - 1
                    For ColIdx As Integer = 0 To _NumCol - 1
                        .Add(New TypedValue(DxfCode.ExtendedDataReal, _
                            _ElvDat(RowIdx, ColIdx)))
                    Next
                Next
            End With

            ' Register the header application name
            SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs(), GrdHdrAid)

            ' Create Xrecord 
            Dim AcdXrd As Xrecord
            ' The record name wraps the grid name as GRD[name]EMB, which SaveLink mirrors with an
            ' LNK suffix.
            Dim RecNam As String = "GRD[" & SurNam & "]EMB"

            ' Add to drawing 
            Dim XrdObj As ObjectId = SupExtDatabase.XRecordSet(SupExtDatabase.ActDbs(), "MapWorks", _
                  RecNam, New ResultBuffer(ResLst.ToArray))
            AcdXrd = DirectCast(XrdObj.GetObject(OpenMode.ForWrite), Xrecord)
            AcdXrd.Data = New ResultBuffer(ResLst.ToArray)
            ' XData may only be attached once GrdHdrAid is registered in the RegApp table, which
            ' is why RegAppAdd runs before this.
            AcdXrd.XData = ResBuf

            ' Obtain stop time and echo message
            Dim CalSec As String = Now.Subtract(SavBeg).TotalSeconds.ToString("0.000")
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Saving GRID from Drawing ... " & _
                       CalSec & " Seconds.", True)
            SavPrc = True
        End If

        ' Completed
        Return SavPrc
    End Function

    Public Function SaveLink(ByVal FilNam As String) As Boolean
        Dim RecNam As String
        Dim RelPat As String = GenSystem.GetRelativePath(SupExtEditor.DwgFull(SupExtEditor.ActEdt()), FilNam)
        Dim UsrSul As String = Path.GetFileNameWithoutExtension(FilNam)
        Dim UsrRes As New ResultBuffer

        With UsrRes
            ' DXF code 1000 is an extended-data string. The record holds the GRDLNK1 marker and
            ' the full file path as given, and the call always returns True.
            .Add(New TypedValue(1000, "GRDLNK1"))
            .Add(New TypedValue(1000, FilNam))
        End With
        RecNam = "GRD[" & UsrSul & "]LNK"
        SupExtDatabase.XRecordSet(SupExtDatabase.ActDbs(), "MapWorks", RecNam, UsrRes)
        UsrRes.Dispose()
        Return True
    End Function

    Public Sub SetNull(Optional ByVal NulVal As Double = -32767)
        ' Purpose: Sets grid to null
        '
        ' Parameters: NulVal - Value to set grid
        '
        ' Returns: none
        '
        ' Remarks: none
        '
        ' Examples: Grid.SetNull(-32767)
        '
        _NulVal = NulVal
        ' ReDim without Preserve drops every existing value before the fill.
        ReDim _ElvDat(_NumRow - 1, _NumCol - 1)
        For IdxR As Integer = 0 To _NumRow - 1
            For IdxC As Integer = 0 To _NumCol - 1
                _ElvDat(IdxR, IdxC) = _NulVal
            Next
        Next
    End Sub

    ''' <summary>
    ''' Sizes the grid so nodes reach or pass both edges of BoxExt. Calling it discards all elevations and
    ''' resets NulVal to -32767.
    ''' </summary>
    Public Sub SetParms _
        (ByVal SurNam As String, _
         ByVal BoxExt As Extents3d, _
         ByVal RowHgt As Double, _
         ByVal ColWid As Double)
        ' Purpose: Sets dimensions of grid 
        '
        ' Parameters: SurNam - Name of grid
        ' BoxExt - Overall Model Size
        ' RowHgt - Height of Cell
        ' ColWid - Width of Cell
        '
        ' Returns: none
        '
        ' Remarks: none
        '
        ' Examples: Grid.SetParms("TstGrd", BoxExt, 25.0, 25.0)
        '
        _CurNam = SurNam
        _ExtBox = BoxExt
        ' The cell count rounds up. Example: width 100 at 25 gives 5 columns at 0, 25,
        ' 50, 75, 100, and width 110 gives 4.4 cells, rounded up to 5, and so 6 columns.
        _NumCol = CInt(Math.Ceiling(SupExtExtents3d.Width(_ExtBox) / ColWid)) + 1
        _NumRow = CInt(Math.Ceiling(SupExtExtents3d.Height(_ExtBox) / RowHgt)) + 1
        _CelWid = ColWid
        _CelHgt = RowHgt
        ' Must follow the row and column counts, because SetNull sizes the array from them.
        Me.SetNull()
    End Sub

    Public Sub SetValue _
        (ByVal RowInd As Integer, _
         ByVal ColInd As Integer, _
         ByVal SetElv As Double)
        ' Purpose: Assigns an elevation to a point
        '
        ' Parameters: RowInd - Row Index
        ' ColInd - Column Index
        ' SetElv - Elevation at Point
        '
        ' Returns: None
        '
        ' Remarks: none
        '
        ' Examples: Srf.SetValue(Row, Col, 28.25)
        '
        ' Set Elevation to Point
        _ElvDat(RowInd, ColInd) = SetElv
    End Sub

    Public Sub SetValue _
        (ByVal PntLoc As Point3d)
        '
        ' Purpose: Assigns the elevation of a point to the grid node at its location
        '
        ' Parameters: PntLoc - Point location and elevation
        '
        ' Returns: none
        '
        ' Is Pnt with Grid Extents
        If SupExtExtents3d.Encloses(_ExtBox, PntLoc, True) Then
            ' Row and Column with RetRng 0 round down, so the point lands on the node at or below
            ' and left of it. Example: X = 160 with MinX 100 and CelWid 25 sets column 2 at X =
            ' 150.
            Dim RowPnt As Integer = Row(PntLoc.Y, 0)
            Dim ColPnt As Integer = Column(PntLoc.X, 0)
            ' Set Elevation to Point
            _ElvDat(RowPnt, ColPnt) = PntLoc.Z
        End If

    End Sub

    Public Sub SetValues _
        (ByVal SetVal As Double, _
         Optional ByVal BndPts As List(Of Point3d) = Nothing)
        ' Purpose: Sets all elevations to a given value
        '
        ' Parameters: SetVal - Value
        ' BndPts - Optional boundary limiting the nodes set
        '
        ' Returns: none
        '
        ' Remarks: none
        '
        ' Examples: Grid.SetValues(100.0)
        '
        If IsNothing(BndPts) Then
            For RowIdx As Integer = 0 To _NumRow - 1
                For ColIdx As Integer = 0 To _NumCol - 1
                    _ElvDat(RowIdx, ColIdx) = SetVal
                Next
            Next
        Else
            Dim PntNor As Double
            Dim PntEas As Double
            For RowIdx As Integer = 0 To _NumRow - 1
                PntNor = _ExtBox.MinPoint.Y + (RowIdx * _CelHgt)
                For ColIdx As Integer = 0 To _NumCol - 1
                    PntEas = _ExtBox.MinPoint.X + (ColIdx * _CelWid)
                    Dim PntLoc As New Point3d(PntEas, PntNor, 0.0#)
                    ' The boundary extents are recomputed for every node. Nodes outside the
                    ' boundary keep their value.
                    If SupExtMath.PntInPoly(PntLoc, SupExtPoint3d.Extents(BndPts), BndPts, True) Then
                        _ElvDat(RowIdx, ColIdx) = SetVal
                    End If
                Next
            Next
        End If
    End Sub

    Public Function StatDict(ByVal ExtPrm As Boolean) As Dictionary(Of String, String)

        Dim UsrDct As New Dictionary(Of String, String)
        With UsrDct

            ' Basic Surface Information
            .Add("SurfaceName", _CurNam)
            .Add("SurfaceType", "GridSurface")
            .Add("Description", _DesStr)
            .Add("MinNorthing", _ExtBox.MinPoint.Y.ToString("0.00"))
            .Add("MinEasting", _ExtBox.MinPoint.X.ToString("0.00"))
            .Add("MaxNorthing", _ExtBox.MaxPoint.Y.ToString("0.00"))
            .Add("MaxEasting", _ExtBox.MaxPoint.X.ToString("0.00"))
            .Add("MinElevation", _ExtBox.MinPoint.Z.ToString("0.00"))
            .Add("MaxElevation", _ExtBox.MaxPoint.Z.ToString("0.00"))
            .Add("MeanElevation", MeanElevation.ToString("0.00"))
            .Add("RowCount", _NumRow)        ' Number of Rows
            .Add("ColCount", _NumCol)        ' Number of Columns
            .Add("CellWidth", _CelWid.ToString("0.0000"))
            .Add("CellHeight", _CelHgt.ToString("0.0000"))
            .Add("Rotation", _Rotate.ToString("0.0000"))
            .Add("CoordSystem", _PrjCod)
            .Add("LinkedFile", _LnkFil)
            .Add("Revision", _DatTim.ToString("F"))

            ' Data Specific
            .Add("NullValue", _NulVal.ToString)

        End With
        Return UsrDct
    End Function

    ''' <summary>
    ''' Computes cut and fill of CmpGrd against this grid. Only cells whose corners carry values on
    ''' both grids are counted. Results are left at their defaults and ValRes stays False when the
    ''' plan extents differ.
    ''' </summary>
    Public Function Volume(ByVal CmpGrd As GridSurface) As Triangulation.VolResults
        '
        ' Purpose: Computes volume of one surface to another 
        '
        ' Parameters: ByVal CmpGrd As GridSurface
        '
        ' Returns: Cut and Fill Information
        '
        ' Remarks: Columns are defined an easting;  Rows are defined a northing coordinate
        ' Volume computations are based on the average of findings 
        '
        ' Examples: Dim Res As VolResults = SurGrd.Volume(ColGrd)
        '
        Dim VolRes As New Triangulation.VolResults

        ' Seperate variables for precsiion
        Dim CmpTop As Double                    ' Elevation at Top
        Dim CmpBot As Double                    ' Elevation at Bottom
        Dim CmpRgt As Double                    ' Elevation at Right
        Dim CmpLft As Double                    ' Elevation at Left
        Dim GdTop, GdBot, GdRgt, GdLft As Double          ' Elevations at endpoints
        Dim DifTop, DifBot, DifRgt, DifLft As Double      ' Difference from Meshes
        'Verify that the grids have the same boundaries

        If SupExtExtents3d.To2D(_ExtBox).Equals(SupExtExtents3d.To2D(CmpGrd.Extents)) Then

            'Calculate area of each rectangular patch
            Dim AreaRec As Double = _CelWid * _CelHgt                                  'Dim for clarity
            For Row As Integer = 0 To _NumRow - 2
                For Col As Integer = 0 To _NumCol - 2
                    'Get grid elevations
                    GdTop = _ElvDat(Row, Col)
                    GdBot = _ElvDat(Row + 1, Col)
                    GdRgt = _ElvDat(Row + 1, Col + 1)
                    GdLft = _ElvDat(Row, Col + 1)
                    ' CmpGrd values are read at the locations of this grid's nodes.
                    CmpTop = CmpElevation(CmpGrd, Row, Col)
                    CmpBot = CmpElevation(CmpGrd, Row + 1, Col)
                    CmpRgt = CmpElevation(CmpGrd, Row + 1, Col + 1)
                    CmpLft = CmpElevation(CmpGrd, Row, Col + 1)

                    'Calculate heights
                    DifTop = CmpTop - GdTop
                    DifBot = CmpBot - GdBot
                    DifRgt = CmpRgt - GdRgt
                    DifLft = CmpLft - GdLft

                    ' Verify surface heights 
                    Dim OktTop As Boolean = True
                    Dim OktRgt As Boolean = True
                    Dim OktBot As Boolean = True
                    Dim OktLft As Boolean = True
                    ' Each flag guards the node its paired condition tests. OktRgt follows the Bot
                    ' node and OktBot follows the Rgt node, and the triangle tests below combine
                    ' them to match.
                    If (GdTop = _NulVal) Or (CmpTop = _NulVal) Then OktTop = False
                    If (GdBot = _NulVal) Or (CmpBot = _NulVal) Then OktRgt = False
                    If (GdRgt = _NulVal) Or (CmpRgt = _NulVal) Then OktBot = False
                    If (GdLft = _NulVal) Or (CmpLft = _NulVal) Then OktLft = False

                    ' Average Heights and Get Volume of Triangles
                    Dim PrvTri As Boolean = False         ' 1:4 Triangles
                    Dim SecTri As Boolean = False         ' 2:3 Triangles
                    Dim TopTri As Boolean = False         ' 1:2 Triangles
                    Dim BotTri As Boolean = False         ' 3:4 Triangles
                    ' With all four corners valid, the cell is split along the Top-Rgt diagonal
                    ' into PrvTri and SecTri.
                    If OktTop And OktRgt And OktBot And OktLft Then

                        PrvTri = True
                        SecTri = True
                    Else
                        ' With one corner null, only the triangle of three valid corners is
                        ' counted, which may lie on the other diagonal (TopTri or BotTri). With
                        ' two or more nulls the cell adds nothing.
                        If OktTop And OktRgt And OktBot Then PrvTri = True
                        If OktTop And OktBot And OktLft Then SecTri = True
                        If OktTop And OktRgt And OktLft Then TopTri = True
                        If OktRgt And OktBot And OktLft Then BotTri = True
                    End If

                    'If triangles types exist, compute volume
                    Dim CmpVolOne As Double
                    Dim CmpVolTwo As Double
                    If PrvTri Then
                        ' Triangle volume is the mean height difference times half the cell area,
                        ' which is sum * area / 6. Example: 10 x 10 cells with differences 1, 2, 3
                        ' give 6 * 100 / 6 = 100, the mean of 2 over 50 square units.
                        CmpVolOne = (DifTop + DifBot + DifRgt) * AreaRec / 6.0#
                    End If
                    If SecTri Then
                        CmpVolTwo = (DifTop + DifRgt + DifLft) * AreaRec / 6.0#
                    End If
                    If TopTri Then
                        CmpVolOne = (DifTop + DifBot + DifLft) * AreaRec / 6.0#
                    End If
                    If BotTri Then
                        CmpVolTwo = (DifBot + DifRgt + DifLft) * AreaRec / 6.0#
                    End If

                    'Add areas and volumes to average, if indicated
                    If PrvTri Or TopTri Then
                        'See if cut or fill is present in triangle
                        If CmpVolOne < 0.0# Then
                            ' Area is booked per triangle as half a cell. A triangle's whole area
                            ' goes to cut or fill by the sign of its net volume, even if its
                            ' corners differ in sign.
                            VolRes.CutAre += AreaRec / 2.0#
                            VolRes.CutVol += Math.Abs(CmpVolOne)
                        ElseIf CmpVolOne > 0.0# Then
                            VolRes.FilAre += AreaRec / 2.0#
                            VolRes.FilVol += Math.Abs(CmpVolOne)
                        Else
                            ' A triangle with zero net volume adds area to flat and nothing to
                            ' either volume.
                            VolRes.FltAre += AreaRec / 2.0#
                        End If
                    End If
                    If SecTri Or BotTri Then
                        'See if cut or fill is present in triangle
                        If CmpVolTwo < 0.0# Then
                            VolRes.CutAre += AreaRec / 2.0#
                            VolRes.CutVol += Math.Abs(CmpVolTwo)
                        ElseIf CmpVolTwo > 0.0# Then
                            VolRes.FilAre += AreaRec / 2.0#
                            VolRes.FilVol += Math.Abs(CmpVolTwo)
                        Else
                            VolRes.FltAre += AreaRec / 2.0#
                        End If
                    End If

                Next Col
            Next Row
            VolRes.ValRes = True
        End If

        Return VolRes

    End Function

#Region "Private Methods"

    ' Returns the column relative to the Grid and the Easting (X coordinate) given 
    Private Function Column(ByVal ChkEas As Double, ByVal RetRng As Integer) As Integer
        ' RetRng: 0 - Find Constraint
        ' 1 - Find top end of range
        ' -1 - Find lower end of range
        Dim DifEas As Double = ChkEas - _ExtBox.MinPoint.X
        ' Cell position along X. Example: MinX 100 and CelWid 25 give X = 160 as 2.4, so column 3
        ' for RetRng 1 and column 2 otherwise. X = 150 gives 2 for any RetRng.
        Dim PrvCel As Double = DifEas / _CelWid
        Dim PrvCol As Long = Fix(PrvCel)
        If PrvCol = PrvCel Then
            Return PrvCol
        Else
            Dim MinCol As Long = CLng(Fix(PrvCel))
            Dim MaxCol As Long = MinCol + 1
            Return CInt(IIf(RetRng = 1, MaxCol, MinCol))
        End If

    End Function

    ' Returns the comparison grid's height at a node of this grid, as NulVal when it has none
    Private Function CmpElevation(ByVal CmpGrd As GridSurface, ByVal RowInd As Integer, ByVal ColInd As Integer) As Double
        Dim CmpElv As Double = CmpGrd.ElevationAt(NodeLocation(RowInd, ColInd))
        If CmpElv = CmpGrd.NulVal OrElse CmpElv = -32767 Then CmpElv = _NulVal
        Return CmpElv
    End Function

    ' Extracts the grid information associated with the surface
    Private Sub HeaderGet _
        (ByVal UseHed As GridSupport.GridHeader)
        ' Purpose: Stores header information
        ' Parameters: UseHed - Grid Header Information
        ' Returns: None
        ' Remarks: None
        ' Examples: HeaderGet(UsrHed)

        ' Get All Header Values
        _DesStr = UseHed.DesStr
        _PrjCod = UseHed.PrjCod.ToString
        _CelWid = UseHed.CelWid
        _CelHgt = UseHed.CelHgt
        _DatTim = UseHed.DatTim
        ' The current extents are replaced by the file's box.
        _ExtBox = New Extents3d(New Point3d(UseHed.EasMin, UseHed.NorMin, UseHed.ElvMin), _
                                New Point3d(UseHed.EasMax, UseHed.NorMax, UseHed.ElvMax))
        _NumRow = UseHed.NumRow
        _NumCol = UseHed.NumCol
        _Rotate = UseHed.Rotate
        _NulVal = UseHed.NulVal

    End Sub

    ' Stores the surfaces over head information
    Private Sub HeaderSet _
        (ByRef UseHed As GridSupport.GridHeader)
        ' Purpose: Stores header information
        ' Parameters: UseHed - Grid Head er Information
        ' Returns: None
        ' Remarks: None
        ' Examples: HeaderSet(UsrHed)

        ' Get All Header Values
        UseHed.CreNam = ""
        UseHed.HdrStr = "MapWorks Surface Grid"
        UseHed.HdrVer = 1
        UseHed.DesStr = _DesStr
        UseHed.PrjCod = GenStrings.ToInteger(_PrjCod)
        UseHed.CelWid = _CelWid
        UseHed.CelHgt = _CelHgt
        UseHed.DatTim = _DatTim
        UseHed.EasMin = _ExtBox.MinPoint.X
        UseHed.NorMin = _ExtBox.MinPoint.Y
        UseHed.ElvMin = _ExtBox.MinPoint.Z
        UseHed.EasMax = _ExtBox.MaxPoint.X
        UseHed.NorMax = _ExtBox.MaxPoint.Y
        UseHed.ElvMax = _ExtBox.MaxPoint.Z
        UseHed.NumRow = _NumRow
        UseHed.NumCol = _NumCol
        UseHed.Rotate = _Rotate
        UseHed.NulVal = _NulVal
    End Sub

    ' Returns the coordinate at a give row and column
    Private Function NodeLocation(ByVal Row As Long, ByVal Col As Long) As Point3d
        ' Purpose: Returns the coordinate at a give row and column
        '
        ' Parameters: Row - Row value (0 based)
        ' Col - Column value(0 based)
        '
        ' Returns: Coordinate
        '
        ' Remarks: Returns point(0,0,0) if invalid location is given
        '
        ' Examples: Dim NodPnt As Point3d = NodeLocation(1, 2)

        Dim PntEas As Double
        Dim PntNor As Double
        Dim PntElv As Double

        ' Proper Row and Column Given
        If Row < _NumRow AndAlso Col < _NumCol Then
            PntEas = _ExtBox.MinPoint.X + (Col * _CelWid)
            PntNor = _ExtBox.MinPoint.Y + (Row * _CelHgt)
            PntElv = _ElvDat(Row, Col)
        End If

        ' Return Elevation
        Return New Point3d(PntEas, PntNor, PntElv)

    End Function

    ' Returns the row relative to the Grid and the Northing (Y coordiante) given 
    Private Function Row(ByVal ChkNor As Double, ByVal RetRng As Integer) As Integer

        ' RetRng:  0 - Find Constraint
        ' 1 - Find top end of range
        ' -1 - Find lower end of range
        Dim DifNor As Double = ChkNor - _ExtBox.MinPoint.Y
        ' Same rule as Column along Y. Fix truncates toward zero, so a northing just below MinY
        ' still yields row 0 as the lower index.
        Dim PrvCel As Double = DifNor / _CelHgt
        Dim PrvRow As Integer = Fix(PrvCel)
        If GenInteger.ToDouble(PrvRow) = PrvCel Then
            ' Value divides evenly
            Return PrvRow
        Else
            ' Compute range
            Dim MinRow As Integer = CInt(Fix(PrvCel))
            Dim MaxRow As Integer = MinRow + 1
            Return CInt(IIf(RetRng = 1, MaxRow, MinRow))
        End If

    End Function
#End Region

End Class
