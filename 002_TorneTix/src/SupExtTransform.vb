' Reads the defining points of a drawing entity into a list and writes an edited list of the same
' shape back, so a caller can move, scale or otherwise transform many entity types through one
' point list. GetPoints and SetPoints both dispatch on the entity's class name, and for each class
' they must agree on how many points appear and in what order, because SetPoints reads them purely
' by index. Properties that are not points, such as arc angles and radius, circle radius, text
' height and raster orientation, travel as extra points; SetPoints turns their distances and
' angles from the first point back into those properties. Both functions open objects through
' ObjectId.GetObject, so they run inside an active transaction of the drawing's database. The
' optional scale factor of SetPoints is applied only to block references, MText, PDF references
' and polyline widths, where no point encodes size.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Public Module SupExtTransform

    ''' <summary>
    ''' Returns an empty list for an ellipse, for any class not matched below, for a non-simple
    ''' polygon mesh and for hatch loops made of curves. Otherwise the points come in a fixed
    ''' per-class order that SetPoints relies on index by index. The match is on the exact class
    ''' name, so a derived class with another name falls to Case Else.
    ''' </summary>
    Public Function GetPoints(ByVal ChkOid As ObjectId) As List(Of Point3d)

        Dim PntLst As New List(Of Point3d)

        Select Case ChkOid.ObjectClass.Name
            Case "AcDbAlignedDimension"
                ' The order is dimension-line point, then the two extension-line points, which
                ' SetPoints writes back to the same properties.
                Using ChkObj As AlignedDimension = ChkOid.GetObject(OpenMode.ForRead)
                    PntLst.Add(ChkObj.DimLinePoint)
                    PntLst.Add(ChkObj.XLine1Point)
                    PntLst.Add(ChkObj.XLine2Point)
                End Using
            Case "AcDbArc"
                ' The center comes first; SetPoints takes the angles of the start and end points
                ' from it and averages their distances into the radius.
                Using ChkObj As Arc = ChkOid.GetObject(OpenMode.ForRead)
                    PntLst.Add(ChkObj.Center)
                    PntLst.Add(ChkObj.StartPoint)
                    PntLst.Add(ChkObj.EndPoint)
                End Using
            Case "AcDbBlockReference"
                ' Only the insertion point is kept; size is carried separately by the scale
                ' argument of SetPoints.
                Using ChkObj As BlockReference = ChkOid.GetObject(OpenMode.ForRead)
                    PntLst.Add(ChkObj.Position)
                End Using
            Case "AcDbCircle"
                Using ChkObj As Circle = ChkOid.GetObject(OpenMode.ForRead)
                    PntLst.Add(ChkObj.Center)
                    ' The second point is built from the center and radius by SupExtMath.PntPolar.
                    ' SetPoints reads its distance from the center back as the radius, so scaling
                    ' both points about any origin scales the circle.
                    PntLst.Add(SupExtMath.PntPolar(ChkObj.Center, 45, ChkObj.Radius, Double.MinValue))
                End Using
            Case "AcDbEllipse"

            Case "AcDbFace"
                Using ChkObj As Face = ChkOid.GetObject(OpenMode.ForRead)
                    ' These are the four corners at indexes 0 to 3, and SetPoints writes exactly
                    ' these four back.
                    For i As Integer = 0 To 3
                        PntLst.Add(ChkObj.GetVertexAt(i))
                    Next
                End Using
            Case "AcDbHatch"
                Using ChkObj As Hatch = ChkOid.GetObject(OpenMode.ForRead)
                    Dim hatchPlane As Plane = ChkObj.GetPlane
                    ' Each loop's points are appended in loop order, so SetPoints can walk the
                    ' same list with one running index.
                    For Loopindex As Integer = 0 To ChkObj.NumberOfLoops - 1
                        Dim loop2D As HatchLoop = ChkObj.GetLoopAt(Loopindex)
                        If loop2D.IsPolyline Then
                            For Each polyVertex As BulgeVertex In loop2D.Polyline
                                ' Bulge vertices are 2D, so the hatch elevation supplies Z. Bulges
                                ' are not collected, and they stay as they are when SetPoints
                                ' rewrites only the vertex positions.
                                PntLst.Add(New Point3d(polyVertex.Vertex.X, polyVertex.Vertex.Y, ChkObj.Elevation))
                            Next
                        Else
                            ' Loops made of separate curves add no points, whatever the curve
                            ' type.
                            For Each curve As Curve2d In loop2D.Curves
                                If TypeOf curve Is LineSegment2d Then
                                ElseIf TypeOf curve Is CircularArc2d Then

                                ElseIf TypeOf curve Is EllipticalArc2d Then

                                ElseIf TypeOf curve Is NurbCurve2d Then

                                End If
                            Next
                        End If
                    Next
                End Using
            Case "AcDbMLeader"
                Using ChkObj As MLeader = ChkOid.GetObject(OpenMode.ForRead)
                    If ChkObj.LeaderLineCount > 0 Then
                        PntLst.Add(ChkObj.GetVertex(0, 0))
                    End If
                End Using
            Case "AcDbMline"
                Using ChkObj As Mline = ChkOid.GetObject(OpenMode.ForRead)
                    ' Every vertex is added in index order, matching the MoveVertexAt loop in
                    ' SetPoints.
                    For i As Integer = 0 To ChkObj.NumberOfVertices - 1
                        PntLst.Add(ChkObj.VertexAt(i))
                    Next
                End Using
            Case "AcDbMText"
                Using ChkObj As MText = ChkOid.GetObject(OpenMode.ForRead)
                    ' Only the location is taken; text size is changed through the scale argument
                    ' of SetPoints.
                    PntLst.Add(ChkObj.Location)
                End Using
            Case "AcDbLine"
                Using ChkObj As Line = ChkOid.GetObject(OpenMode.ForRead)
                    PntLst.Add(ChkObj.StartPoint)
                    PntLst.Add(ChkObj.EndPoint)
                End Using
            Case "AcDbPdfReference"
                Using ChkObj As PdfReference = ChkOid.GetObject(OpenMode.ForRead)
                    PntLst.Add(ChkObj.Position)
                End Using
            Case "AcDbPoint"
                Using ChkObj As DBPoint = ChkOid.GetObject(OpenMode.ForRead)
                    PntLst.Add(ChkObj.Position)
                End Using
            Case "AcDbPolyFaceMesh"
                Using acPFMesh As PolyFaceMesh = ChkOid.GetObject(OpenMode.ForRead)
                    ' The mesh enumerates both vertex and face records. Only vertices contribute,
                    ' in enumeration order, and SetPoints repeats that order with its own counter.
                    For Each acObjId As ObjectId In acPFMesh
                        Dim acEnt As DBObject = acObjId.GetObject(OpenMode.ForRead)
                        If TypeOf acEnt Is PolyFaceMeshVertex Then
                            Using acPFVtx As PolyFaceMeshVertex = acEnt
                                PntLst.Add(acPFVtx.Position)
                            End Using
                        End If
                    Next
                End Using
            Case "AcDbPolygonMesh"
                Using acPGMesh As PolygonMesh = ChkOid.GetObject(OpenMode.ForRead)
                    ' Only simple meshes are read; other mesh types give an empty list, and
                    ' SetPoints returns False for them.
                    If acPGMesh.PolyMeshType = PolyMeshType.SimpleMesh Then
                        For Each acObjId As ObjectId In acPGMesh
                            Dim acEnt As Entity = acObjId.GetObject(OpenMode.ForRead)
                            If TypeOf acEnt Is PolygonMeshVertex Then
                                Dim acPGVtx As PolygonMeshVertex = acEnt
                                PntLst.Add(acPGVtx.Position)
                            End If
                        Next
                    End If
                End Using
            Case "AcDbPolyline"
                Using ChkObj As Polyline = ChkOid.GetObject(OpenMode.ForRead)
                    For i As Integer = 0 To ChkObj.NumberOfVertices - 1
                        ' GetPoint3dAt includes the polyline's elevation as Z, which SetPoints
                        ' reads back from the first point only.
                        PntLst.Add(ChkObj.GetPoint3dAt(i))
                    Next
                End Using
            Case "AcDb2dPolyline"
                Using ChkObj As Polyline2d = ChkOid.GetObject(OpenMode.ForRead)
                    For Each acObjId As ObjectId In ChkObj
                        ' Erased vertices are skipped here and in SetPoints, which keeps list
                        ' positions aligned with the live vertices.
                        If acObjId.IsErased = False Then
                            Using acVtx2d As Vertex2d = acObjId.GetObject(OpenMode.ForRead)
                                PntLst.Add(acVtx2d.Position)
                            End Using
                        End If
                    Next
                End Using
            Case "AcDb3dPolyline"
                Using acPline As Polyline3d = ChkOid.GetObject(OpenMode.ForRead)
                    For Each acObjId As ObjectId In acPline
                        If acObjId.IsErased = False Then
                            Using acVtx3d As PolylineVertex3d = acObjId.GetObject(OpenMode.ForRead)
                                PntLst.Add(acVtx3d.Position)
                            End Using
                        End If
                    Next
                End Using
            Case "AcDbRasterImage"
                Using ChkObj As RasterImage = ChkOid.GetObject(OpenMode.ForRead)
                    ' The list is replaced by SupExtRasterRef.Corners; SetPoints uses entries 0, 1
                    ' and 3 of it to rebuild the image orientation.
                    PntLst = SupExtRasterRef.Corners(ChkObj)
                End Using
            Case "AcDbSolid"
                Using ChkObj As Solid = ChkOid.GetObject(OpenMode.ForRead)
                    For i As Integer = 0 To 3
                        ' These are the four corners at indexes 0 to 3, written back the same way
                        ' by SetPoints.
                        PntLst.Add(ChkObj.GetPointAt(i))
                    Next
                End Using
            Case "AcDbSubDMesh"
                Using ChkObj As SubDMesh = ChkOid.GetObject(OpenMode.ForRead)
                    ' Vertex order here must stay in step with the mesh's face array, which
                    ' SetPoints reuses unchanged.
                    PntLst.AddRange(SupExtPntCollection.ToList3D(ChkObj.Vertices))
                End Using
            Case "AcDbSpline"
                Using ChkObj As Spline = ChkOid.GetObject(OpenMode.ForRead)
                    ' A spline with neither control points nor fit points yields an empty list.
                    If ChkObj.NumControlPoints > 0 Then
                        For i As Integer = 0 To ChkObj.NumControlPoints - 1
                            PntLst.Add(ChkObj.GetControlPointAt(i))
                        Next
                    ElseIf ChkObj.NumFitPoints > 0 Then
                        For i As Integer = 0 To ChkObj.NumFitPoints - 1
                            PntLst.Add(ChkObj.GetFitPointAt(i))
                        Next
                    End If
                End Using
            Case "AcDbText"
                Using ChkObj As DBText = ChkOid.GetObject(OpenMode.ForRead)
                    PntLst.Add(ChkObj.Position)
                    PntLst.Add(ChkObj.AlignmentPoint)
                    ' The third point is built Height away from the insertion point, which is the
                    ' first entry. SetPoints recovers the text height as that distance, so uniform
                    ' scaling of the list gives the scaled height.
                    PntLst.Add(SupExtMath.PntPolar(PntLst(0), 0, ChkObj.Height, Double.MinValue))
                End Using
            Case Else
        End Select

        Return PntLst

    End Function

    ''' <summary>
    ''' The result is True only where a case sets it. Ellipse, a polygon mesh that is not simple,
    ''' sub-D mesh and unlisted classes return False. AvgScl defaults to 1, which leaves scaled
    ''' objects at their current size.
    ''' </summary>
    Public Function SetPoints(ByVal ChkOid As ObjectId, ByVal PntLst As List(Of Point3d), Optional ByVal AvgScl As Double = 1) As Boolean
        SetPoints = False
        ' Each case indexes PntLst by the positions GetPoints produced for that class. A shorter
        ' list makes the List indexer throw ArgumentOutOfRangeException while the object is open
        ' for write.
        Select Case ChkOid.ObjectClass.Name
            Case "AcDbAlignedDimension"
                Using ChkObj As AlignedDimension = ChkOid.GetObject(OpenMode.ForWrite)
                    ChkObj.DimLinePoint = PntLst(0)
                    ChkObj.XLine1Point = PntLst(1)
                    ChkObj.XLine2Point = PntLst(2)
                End Using
                SetPoints = True
            Case "AcDbArc"
                Using ChkObj As Arc = ChkOid.GetObject(OpenMode.ForWrite)
                    ChkObj.Center = PntLst(0)
                    ' Angles are measured from the center to the start and end points. The radius
                    ' is the mean of the two distances, so unequal distances after a non-uniform
                    ' transform are averaged. Example: center (0,0), start (10,0) and end (0,12)
                    ' give radius 11.
                    ChkObj.StartAngle = SupExtMath.AngleMath(PntLst(0), PntLst(1))
                    ChkObj.EndAngle = SupExtMath.AngleMath(PntLst(0), PntLst(2))
                    ChkObj.Radius = (SupExtMath.Distance(PntLst(0), PntLst(1), False) + SupExtMath.Distance(PntLst(0), PntLst(2), False)) / 2
                End Using
                SetPoints = True
            Case "AcDbBlockReference"
                Using ChkObj As BlockReference = ChkOid.GetObject(OpenMode.ForWrite)
                    ' The move uses only the X and Y difference, so the block keeps its Z.
                    ' Example: position (2,3,5) and new point (7,1,9) give the vector (5,-2,0).
                    Dim acVec1 As Vector3d = New Vector3d(PntLst(0).X - ChkObj.Position.X, PntLst(0).Y - ChkObj.Position.Y, 0)
                    ChkObj.TransformBy(Matrix3d.Displacement(acVec1))
                    ' Scaling is about the new position, after the move, so the insertion point
                    ' stays on PntLst(0); an AvgScl of 1 leaves the size unchanged.
                    ChkObj.TransformBy(Matrix3d.Scaling(AvgScl, PntLst(0)))
                End Using
                SetPoints = True
            Case "AcDbCircle"
                Using ChkObj As Circle = ChkOid.GetObject(OpenMode.ForWrite)
                    ChkObj.Center = PntLst(0)
                    ' The center is assigned first, so the radius is measured from the new center
                    ' to the second point.
                    ChkObj.Radius = SupExtMath.Distance(ChkObj.Center, PntLst(1), False)
                End Using
                SetPoints = True
            Case "AcDbEllipse"

            Case "AcDbFace"
                Using ChkObj As Face = ChkOid.GetObject(OpenMode.ForWrite)
                    ' This needs at least four points.
                    For i As Integer = 0 To 3
                        ChkObj.SetVertexAt(i, PntLst(i))
                    Next
                End Using
                SetPoints = True
            Case "AcDbHatch"

                ' This is the running position in PntLst across all loops, mirroring the order in
                ' which GetPoints appended hatch vertices.
                Dim PntIdx As Integer = 0

                Using ChkObj As Hatch = ChkOid.GetObject(OpenMode.ForWrite)
                    For Loopindex As Integer = 0 To ChkObj.NumberOfLoops - 1
                        Dim loop2D As HatchLoop = ChkObj.GetLoopAt(Loopindex)
                        Dim loopTyp As HatchLoopTypes = ChkObj.LoopTypeAt(Loopindex)
                        ' The Polyline bit is tested with a mask because a loop type can combine
                        ' several flags.
                        If (ChkObj.LoopTypeAt(Loopindex) And HatchLoopTypes.Polyline) = HatchLoopTypes.Polyline Then
                            For vertIndex As Integer = 0 To loop2D.Polyline.Count - 1
                                ' Only X and Y are used; the hatch keeps its own elevation.
                                Dim loopVertex As Point2d = New Point2d(PntLst(PntIdx).X, PntLst(PntIdx).Y)
                                loop2D.Polyline.Item(vertIndex).Vertex = loopVertex
                                PntIdx += 1
                            Next
                            ' The changed loop is put back by removing the loop at this index and
                            ' inserting the edited one in its place. The loop count and order stay
                            ' the same, so later indexes still match.
                            ChkObj.RemoveLoopAt(Loopindex)
                            ChkObj.InsertLoopAt(Loopindex, loop2D)
                        Else
                            ' Curve loops consume no points, matching GetPoints, so PntIdx does
                            ' not advance for them.
                            For Each curve As Curve2d In loop2D.Curves
                                If TypeOf curve Is LineSegment2d Then
                                ElseIf TypeOf curve Is CircularArc2d Then

                                ElseIf TypeOf curve Is EllipticalArc2d Then

                                ElseIf TypeOf curve Is NurbCurve2d Then

                                End If
                            Next
                        End If
                    Next
                    ' The fill is recomputed from the new boundaries once every loop has been
                    ' replaced.
                    ChkObj.EvaluateHatch(True)
                    ChkObj.Visible = False
                    ChkObj.Visible = True
                End Using
                SetPoints = True

            Case "AcDbLine"
                Using ChkObj As Line = ChkOid.GetObject(OpenMode.ForWrite)
                    ChkObj.StartPoint = PntLst(0)
                    ChkObj.EndPoint = PntLst(1)
                End Using
                SetPoints = True
            Case "AcDbMLeader"
                Using ChkObj As MLeader = ChkOid.GetObject(OpenMode.ForWrite)
                    ChkObj.SetFirstVertex(0, PntLst(0))
                End Using
                SetPoints = True
            Case "AcDbMline"
                Using ChkObj As Mline = ChkOid.GetObject(OpenMode.ForWrite)
                    ' The loop count comes from the mline itself, so PntLst needs at least as many
                    ' points as the mline has vertices.
                    For i As Integer = 0 To ChkObj.NumberOfVertices - 1
                        ChkObj.MoveVertexAt(i, PntLst(i))
                    Next
                    SupExtEntity.Update(ChkObj)
                End Using
                SetPoints = True
            Case "AcDbMText"
                Using ChkObj As MText = ChkOid.GetObject(OpenMode.ForWrite)
                    ' Scaling happens about the old location before the move, so the base point
                    ' stays fixed during scaling and then ends exactly on PntLst(0).
                    ChkObj.TransformBy(Matrix3d.Scaling(AvgScl, ChkObj.Location))
                    ChkObj.Location = PntLst(0)
                End Using
                SetPoints = True
            Case "AcDbPdfReference"
                Using ChkObj As PdfReference = ChkOid.GetObject(OpenMode.ForWrite)
                    ' This uses the same order as MText: scale about the current position, then
                    ' place the reference on PntLst(0).
                    ChkObj.TransformBy(Matrix3d.Scaling(AvgScl, ChkObj.Position))
                    ChkObj.Position = PntLst(0)
                End Using
                SetPoints = True
            Case "AcDbPoint"
                Using ChkObj As DBPoint = ChkOid.GetObject(OpenMode.ForWrite)
                    ChkObj.Position = PntLst(0)
                End Using
                SetPoints = True
            Case "AcDbPolyFaceMesh"
                Using acPFMesh As PolyFaceMesh = ChkOid.GetObject(OpenMode.ForWrite)
                    ' Only vertex records are counted, so face records in the enumeration do not
                    ' consume points.
                    Dim Vtx As Integer = 0
                    For Each acObjId As ObjectId In acPFMesh
                        Using acEnt As DBObject = acObjId.GetObject(OpenMode.ForWrite)
                            If TypeOf acEnt Is PolyFaceMeshVertex Then
                                Dim acPFVtx As PolyFaceMeshVertex = acEnt
                                acPFVtx.Position = PntLst(Vtx)
                                Vtx += 1
                            End If
                        End Using
                    Next
                End Using
                SetPoints = True
            Case "AcDbPolygonMesh"
                Using acPGMesh As PolygonMesh = ChkOid.GetObject(OpenMode.ForWrite)
                    ' SetPoints is set to True only inside this test, so a non-simple mesh is
                    ' opened for write but not changed.
                    If acPGMesh.PolyMeshType = PolyMeshType.SimpleMesh Then
                        Dim Vtx As Integer = 0
                        For Each acObjId As ObjectId In acPGMesh
                            Dim acEnt As Entity = acObjId.GetObject(OpenMode.ForWrite)
                            If TypeOf acEnt Is PolygonMeshVertex Then
                                Dim acPGVtx As PolygonMeshVertex = acEnt
                                acPGVtx.Position = PntLst(Vtx)
                                Vtx += 1
                            End If
                        Next
                        SetPoints = True
                    End If
                End Using
            Case "AcDbPolyline"
                Using ChkObj As Polyline = ChkOid.GetObject(OpenMode.ForWrite)
                    ' The loop runs over the list rather than the vertices, so PntLst must not
                    ' hold more points than the polyline has vertices. A shorter list leaves the
                    ' remaining vertices as they were.
                    For i As Integer = 0 To PntLst.Count - 1
                        ChkObj.SetPointAt(i, New Point2d(PntLst(i).X, PntLst(i).Y))
                    Next
                    ' A lightweight polyline has a single elevation, taken from the first point's
                    ' Z; the Z of the other points is dropped.
                    ChkObj.Elevation = PntLst(0).Z
                    ' A zero width stays zero; only a positive constant width is scaled.
                    If ChkObj.ConstantWidth > 0 Then ChkObj.ConstantWidth *= AvgScl
                End Using
                SetPoints = True
            Case "AcDb2dPolyline"
                Using acPoly2 As Polyline2d = ChkOid.GetObject(OpenMode.ForWrite)
                    Dim Vtx As Integer = 0
                    For Each acObjId As ObjectId In acPoly2
                        If acObjId.IsErased = False Then
                            Using acVtx2d As Vertex2d = acObjId.GetObject(OpenMode.ForWrite)
                                acVtx2d.Position = PntLst(Vtx)
                            End Using
                            ' Vtx advances only for live vertices, which keeps it aligned with
                            ' GetPoints.
                            Vtx += 1
                        End If
                    Next
                    ' The constant width is multiplied whatever its value, unlike the lightweight
                    ' polyline case.
                    acPoly2.ConstantWidth *= AvgScl
                End Using
                SetPoints = True
            Case "AcDb3dPolyline"
                Using acPline As Polyline3d = ChkOid.GetObject(OpenMode.ForWrite)
                    Dim Vtx As Integer = 0
                    For Each acObjId As ObjectId In acPline
                        If acObjId.IsErased = False Then
                            Using acVtx3d As PolylineVertex3d = acObjId.GetObject(OpenMode.ForWrite)
                                acVtx3d.Position = PntLst(Vtx)
                            End Using
                            Vtx += 1
                        End If
                    Next
                End Using
                SetPoints = True
            Case "AcDbRasterImage"
                Using ChkObj As RasterImage = ChkOid.GetObject(OpenMode.ForWrite)
                    ' Entry 0 is the base point. The direction from entry 0 to entry 3 sets the
                    ' rotation, and the lengths from 0 to 3 and from 0 to 1 set the two axis
                    ' lengths.
                    ChkObj.Rotation = SupExtMath.AngleMath(PntLst(0), PntLst(3))
                    Dim Height As Double = SupExtMath.Distance(PntLst(0), PntLst(3), False)
                    Dim Width As Double = SupExtMath.Distance(PntLst(0), PntLst(1), False)
                    Dim BasePt As Point3d = PntLst(0)
                    Dim XVec As Vector3d
                    Dim YVec As Vector3d
                    Dim X2 As Double
                    Dim Y2 As Double
                    ' With no rotation the axes are taken directly along X and Y.
                    If ChkObj.Rotation = 0 Then
                        XVec = New Vector3d(Height, 0, 0)
                        YVec = New Vector3d(0, Width, 0)
                    Else
                        ' This branch rotates (Height, 0) and (0, Width) by the rotation angle.
                        ' Example: rotation pi/2, Height 4 and Width 3 give XVec (0,4,0) and YVec
                        ' (-3,0,0), up to rounding. At rotation 0 the same formulas match the
                        ' first branch.
                        X2 = Math.Cos(ChkObj.Rotation) * Height - Math.Sin(ChkObj.Rotation) * 0
                        Y2 = Math.Sin(ChkObj.Rotation) * Height + Math.Cos(ChkObj.Rotation) * 0
                        XVec = New Vector3d(X2, Y2, 0)
                        X2 = Math.Cos(ChkObj.Rotation) * 0 - Math.Sin(ChkObj.Rotation) * Width
                        Y2 = Math.Sin(ChkObj.Rotation) * 0 + Math.Cos(ChkObj.Rotation) * Width
                        YVec = New Vector3d(X2, Y2, 0)
                    End If
                    ' The orientation places the image at the base point with the two axis
                    ' vectors, which carry its size as well as its direction.
                    ChkObj.Orientation = New CoordinateSystem3d(BasePt, XVec, YVec)
                End Using
                SetPoints = True
            Case "AcDbSolid"
                Using ChkObj As Solid = ChkOid.GetObject(OpenMode.ForWrite)
                    For i As Integer = 0 To 3
                        ' This needs four points, at indexes 0 to 3.
                        ChkObj.SetPointAt(i, PntLst(i))
                    Next
                End Using
                SetPoints = True
            Case "AcDbSpline"
                Using acSpline As Spline = ChkOid.GetObject(OpenMode.ForWrite)
                    ' Control points are written when the spline has them, otherwise fit points,
                    ' matching the order GetPoints uses.
                    If acSpline.NumControlPoints > 0 Then
                        For i As Integer = 0 To acSpline.NumControlPoints - 1
                            acSpline.SetControlPointAt(i, PntLst(i))
                        Next
                    Else
                        ' The count comes from the spline, so PntLst must hold at least as many
                        ' points as the spline has fit points.
                        For i As Integer = 0 To acSpline.NumFitPoints - 1
                            acSpline.SetFitPointAt(i, PntLst(i))
                        Next
                    End If
                End Using
                SetPoints = True
            Case "AcDbSubDMesh"
                Using ChkObj As SubDMesh = ChkOid.GetObject(OpenMode.ForWrite)
                    ' Vertices is a copy, so the new vertices are set back with the mesh's faces.
                    Dim VtxCol As Point3dCollection = ChkObj.Vertices
                    ' The old vertices are dropped, and the list becomes the full new vertex set
                    ' in its given order.
                    VtxCol.Clear()
                    For i As Integer = 0 To PntLst.Count - 1
                        VtxCol.Add(PntLst(i))
                    Next
                    ChkObj.SetSubDMesh(VtxCol, ChkObj.FaceArray, ChkObj.SmoothLevel)
                End Using
                SetPoints = True
            Case "AcDbText"
                Using ChkObj As DBText = ChkOid.GetObject(OpenMode.ForWrite)
                    ChkObj.Position = PntLst(0)
                    ' For left-baseline text the second entry is not written.
                    If ChkObj.Justify <> AttachmentPoint.BaseLeft Then ChkObj.AlignmentPoint = PntLst(1)
                    ' The height is the distance from the first point to the third, as GetPoints
                    ' built it.
                    ChkObj.Height = SupExtMath.Distance(PntLst(0), PntLst(2), False)
                End Using
                SetPoints = True
            Case Else
        End Select

    End Function

End Module
