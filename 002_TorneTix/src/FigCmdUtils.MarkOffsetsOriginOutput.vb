' Implements four interactive AutoCAD commands that work on selected arcs, lines, mlines,
' polylines and splines, always reading vertex data through GenFigures.GetData and
' Vertex3dList.Points. Mark collects points by a chosen method and draws temporary markers at
' them; Offsets creates offset copies in one or both flow directions; Origin moves the start of a
' closed figure to a picked vertex; Output lists each figure's vertices, stations and arc radii in
' a grid. Mark and Offsets read their last answers from the registry under "MapWorks" and write
' them back, so the defaults carry over between runs.
Imports System.Math
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenAutocad
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenDouble

Partial Module FigCmdUtils


  '----------------------------------------------------------------------------
  Public Sub Mark()

    'Set help string
    SupExtEditor.DrawClear(SupExtEditor.ActEdt())
    SupExtEditor.SetCommandHelp(ActEdt, "")

    'Load the last settings
    Dim sSym As String = RegGetValue("MapWorks", "FigMrkTmp", "SymTyp", "Point")
    ' The symbol and size change only in the Type branch. Every other method draws with whatever
    ' values are stored here.
    Dim iSiz As Integer = RegGetValue("MapWorks", "FigMrkTmp", "SymSiz", 10)

    'Prompt for figures
    ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
    Dim FilSet As New List(Of TypedValue)
    ' Group code 0 filters on entity type, so the selection accepts only the comma-separated types
    ' listed.
    FilSet.Add(New TypedValue(0, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
    Dim SelFltr As New SelectionFilter(FilSet.ToArray)
    Dim PrmSelSet As PromptSelectionResult = ActEdt.GetSelection(SelFltr)
    If PrmSelSet.Status <> PromptStatus.OK Then Exit Sub

    'Get method
    Dim PmtKey As New PromptKeywordOptions(vbCrLf & "DS> Method:")
    ' The capital letters are the keyword shortcuts. coMmon uses M because C is already taken by
    ' Centroids.
    PmtKey.Keywords.Add("Centroids")
    PmtKey.Keywords.Add("coMmon")
    PmtKey.Keywords.Add("Elevation")
    PmtKey.Keywords.Add("Origin")
    PmtKey.Keywords.Add("Surface")
    PmtKey.Keywords.Add("Type")
    PmtKey.Keywords.Add("Vertices")
    ' The default is saved only for non-Type answers, so Type never becomes the default method.
    PmtKey.Keywords.Default = RegGetValue("MapWorks", "FigMrkTmp", "PrcMth", "Vertices")

    Dim PrmKey As PromptResult = ActEdt.GetKeywords(PmtKey)
    If PrmKey.Status <> PromptStatus.OK And PrmKey.Status <> PromptStatus.Keyword Then Exit Sub
    ' The Type branch only stores the symbol and size and draws nothing. To place markers, the
    ' command must be run again with a point method.
    If PrmKey.StringResult = "Type" Then
      'Get Symbol
      Dim PmtSym As New PromptKeywordOptions(vbCrLf & "DS> Symbol:")
      PmtSym.Keywords.Add("Dot")
      PmtSym.Keywords.Add("Point")
      PmtSym.Keywords.Add("Square")
      PmtSym.Keywords.Add("Triangle")
      PmtSym.Keywords.Default = sSym
      Dim PrmSym As PromptResult = ActEdt.GetKeywords(PmtSym)
      If PrmSym.Status <> PromptStatus.OK And PrmSym.Status <> PromptStatus.Keyword Then Exit Sub

      'Get Size
      Dim PmtSiz As New PromptIntegerOptions(vbCrLf & "DS> Size:")
      PmtSiz.DefaultValue = iSiz
      Dim PrmSiz As PromptIntegerResult = ActEdt.GetInteger(PmtSiz)
      If PrmSiz.Status <> PromptStatus.OK Then Exit Sub

      'Save values as defaults
      RegPutValue("MapWorks", "FigMrkTmp", "SymTyp", PrmSym.StringResult)
      RegPutValue("MapWorks", "FigMrkTmp", "SymSiz", PrmSiz.Value)
      sSym = PrmSym.StringResult
      iSiz = PrmSiz.Value
    Else
      'Set methode default
      RegPutValue("MapWorks", "FigMrkTmp", "PrcMth", PrmKey.StringResult)

      '@@@Create Markers
      Dim FigOri As New List(Of Double) 'Origin azimuth
      ' FigOri is filled only by the Origin method, with one entry per point in Points. The
      ' drawing step uses it only when the two lists have the same length.
      Dim Points As New List(Of Point3d) 'Markers
      Using Transaction As Transaction = ActDbs.TransactionManager.StartTransaction
        Select Case PrmKey.StringResult
          Case "Centroids"
            Dim Figure As Entity
            For Each FigId As ObjectId In PrmSelSet.Value.GetObjectIds
              Figure = CType(Transaction.GetObject(FigId, OpenMode.ForRead), Entity)
              ' Each figure yields exactly one point, computed from all its vertices.
              Points.Add(SupExtPoint3d.Centroid(Vertex3dList.Points(GenFigures.GetData(Figure)), SupExtPoint3d.CentroidMethod.AlwaysInside))
            Next
          Case "coMmon"
            '@@@Sort list ascending
            '@@@Remove all duplicates
            '@@@Add to marker list
            Dim AllPoints As New List(Of Point3d)
            Dim Figure As Entity
            For Each FigId As ObjectId In PrmSelSet.Value.GetObjectIds
              '@@@Get figure from model space
              Figure = CType(Transaction.GetObject(FigId, OpenMode.ForRead), Entity)
              AllPoints.AddRange(Vertex3dList.Points(GenFigures.GetData(Figure)))
            Next

            'Sort and count all the points (figures)
            'Add only those points that appear more than once (common)
            AllPoints.Sort(AddressOf SupExtPoint3d.Point3dByXY)
            ' Sorting with Point3dByXY places equal points next to each other. J holds the first
            ' index of the current run and K counts further matches. Points are compared on exact
            ' X and Y only, so Z is ignored. Example with sorted points A,A,B,C,C,C: at I=1 K
            ' becomes 1; at I=2 B differs, A is added, and J=2, K=0; at I=3 K is 0, so B is
            ' dropped and J=3; I=4 and I=5 raise K to 2. The loop then ends without adding C.
            Dim I As Integer
            Dim J As Integer = 0
            Dim K As Integer = 0
            For I = 1 To AllPoints.Count - 1
              Dim Common As Boolean = False
              If AllPoints(I).X = AllPoints(J).X Then
                If AllPoints(I).Y = AllPoints(J).Y Then
                  Common = True
                End If
              End If
              If Common Then
                K += 1
              Else
                If K > 0 Then
                  Points.Add(AllPoints(J))
                End If
                J = I
                K = 0
              End If
            Next
            ' The last run never reaches the Else branch, so it is flushed here. In the example
            ' this adds C, giving A and C.
            If K > 0 Then
              Points.Add(AllPoints(J))
            End If

          Case "Elevation"
            Dim PmtZ As New PromptDoubleOptions(vbCrLf & "DS> Elevation:")
            Dim PrmZ As PromptDoubleResult = ActEdt.GetDouble(PmtZ)
            ' Cancelling here leaves the whole command, and no markers are drawn.
            If PrmZ.Status <> PromptStatus.OK Then Exit Sub
            Dim Z As Double = PrmZ.Value

            '@@@Create Points from selected polylines that contain the specified Z
            Dim Figure As Entity
            Dim FigPts As List(Of Point3d)
            For Each FigId In PrmSelSet.Value.GetObjectIds
              '@@@Get polyline from model space
              Figure = CType(Transaction.GetObject(FigId, OpenMode.ForRead), Entity)
              FigPts = Vertex3dList.Points(GenFigures.GetData(Figure))

              '@@@Find vertices and segments that contains the Z value
              If SupExtPoint3d.IsFlat(FigPts, -1) = False Then
                ' For a closed figure, the first point is appended so that the closing segment is
                ' tested too.
                If SupExtEntity.IsClosed(Figure) Then FigPts.Add(FigPts(0))
                For I As Integer = 0 To FigPts.Count - 2
                  Dim PntA As Point3d = FigPts(I + 0)
                  Dim PntB As Point3d = FigPts(I + 1)
                  ' A point is produced for each segment whose end elevations are accepted by
                  ' Between for Z. DistOnLine turns Z into a distance from PntA, and PntOnLine
                  ' places the point at that distance on the segment.
                  If Between(Z, PntA.Z, PntB.Z) Then
                    Dim Dst As Double = SupExtPoint3d.DistOnLine(PntA, PntB, Z)
                    Dim Pnt As Point3d = PntOnLine(PntA, PntB, Dst)
                    Points.Add(Pnt)
                  End If
                Next
              End If
            Next

          Case "Origin"
            '@@@Create Points from selected polylines
            Dim Figure As Entity
            Dim FigPts As List(Of Point3d)
            For Each FigId In PrmSelSet.Value.GetObjectIds
              '@@@Get polyline from model space
              Figure = CType(Transaction.GetObject(FigId, OpenMode.ForRead), Entity)
              FigPts = Vertex3dList.Points(GenFigures.GetData(Figure))
              ' The start vertex is marked. The direction towards the second vertex is stored for
              ' the pointer symbol.
              Points.Add(FigPts(0))
              If FigPts.Count > 1 Then
                FigOri.Add(Azimuth(FigPts(0), FigPts(1)))
              Else
                ' -1 means the figure has no second vertex, so there is no direction. The drawing
                ' step draws a plus sign for any negative value.
                FigOri.Add(-1)
              End If
            Next

          Case "Surface"
            'Get the surface
            Dim SurSel As Surfaces.SurfaceInfo = Surfaces.EditorSelect()
            ' The command stops if no surface was chosen.
            If SurSel.ValRes = False Then Exit Sub

            'Create Points at Intesection
            Dim Figure As Entity
            Dim FigDat As List(Of Vertex3d)
            Dim FigPts As List(Of Point3d)
            For Each FigId In PrmSelSet.Value.GetObjectIds

              '@@@Get polyline information from its entity
              Figure = CType(FigId.GetObject(OpenMode.ForRead), Entity)
              FigDat = GenFigures.GetData(Figure)
              FigPts = Vertex3dList.Points(FigDat)

              '@@@Get intersections between the polylines's segments and surface triangles
              Dim Pnt1 As Point3d
              Dim Pnt2 As Point3d
              Dim PntX As Point3d
              ' Unlike Elevation, no closing segment is appended here. Only segments between
              ' consecutive vertices are intersected with the surface.
              For Itm As Integer = 0 To FigPts.Count - 2
                Pnt1 = FigPts(Itm + 0)
                Pnt2 = FigPts(Itm + 1)
                PntX = Surfaces.Intersection(SurSel.SurNam, Pnt1, Pnt2)
                ' Only intersections that IsValid accepts become markers.
                If SupExtPoint3d.IsValid(PntX) Then
                  Points.Add(PntX)
                End If
              Next
            Next

          Case "Vertices"
            '@@@Create Points from selected polylines
            Dim Figure As Entity
            For Each FigId In PrmSelSet.Value.GetObjectIds
              '@@@Get polyline from model space
              Figure = CType(Transaction.GetObject(FigId, OpenMode.ForRead), Entity)
              Points.AddRange(Vertex3dList.Points(GenFigures.GetData(Figure)))
            Next
        End Select
      End Using

      '@@@Create markers
      If Points.Count > 0 Then
        ' Mark only reads from the database, and its transaction ends without a commit.
        Select Case sSym
          Case "Dot"
            For Each Point As Point3d In Points
              SupExtEditor.DrawDot(ActEdt, Point, iSiz)
            Next
          Case "Point"
            ' The lists match in length only after the Origin method. Every other method leaves
            ' FigOri empty and gets plus signs.
            If FigOri.Count = Points.Count Then
              For I As Integer = 0 To Points.Count - 1
                If FigOri(I) >= 0 Then
                  SupExtEditor.DrawPointer(ActEdt, Points(I), FigOri(I), iSiz)
                Else
                  SupExtEditor.DrawPlus(ActEdt, Points(I), iSiz)
                End If
              Next
            Else
              For Each Point As Point3d In Points
                SupExtEditor.DrawPlus(ActEdt, Point, iSiz)
              Next
            End If
          Case "Square"
            For Each Point As Point3d In Points
              SupExtEditor.DrawSquare(ActEdt, Point, iSiz)
            Next
          Case "Triangle"
            For Each Point As Point3d In Points
              SupExtEditor.DrawTriangle(ActEdt, Point, iSiz)
            Next
        End Select
      End If
    End If
  End Sub

  'Create offset figures in CW or CCW
  Public Sub Offsets()

    'Set help string
    SupExtEditor.SetCommandHelp(ActEdt, "")

    'Prompt for figures
    ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
    ' Group code 0 restricts the selection to the listed entity types, as in Mark.
    Dim FilSet As New List(Of TypedValue)
    FilSet.Add(New TypedValue(0, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
    Dim SelFltr As New SelectionFilter(FilSet.ToArray)
    Dim PrmSelSet As PromptSelectionResult = ActEdt.GetSelection(SelFltr)
    If PrmSelSet.Status <> PromptStatus.OK Then Exit Sub

    'Get distance
    Dim PmtSeg As New PromptDoubleOptions(vbCrLf & "DS> Horizontal Distance:")
    ' The horizontal distance defaults to 10 and the vertical distance to 0 until values are
    ' saved.
    PmtSeg.DefaultValue = RegGetValue("MapWorks", "FigDrwOfs", "HorDis", 10.0)
    Dim PrmSeg1 As PromptDoubleResult = ActEdt.GetDouble(PmtSeg)
    If PrmSeg1.Status <> PromptStatus.OK Then Exit Sub

    Dim PmtSeg2 As New PromptDoubleOptions(vbCrLf & "DS> Vertical Distance:")
    PmtSeg2.DefaultValue = RegGetValue("MapWorks", "FigDrwOfs", "VerDis", 0.0)
    Dim PrmSeg2 As PromptDoubleResult = ActEdt.GetDouble(PmtSeg2)
    If PrmSeg2.Status <> PromptStatus.OK Then Exit Sub

    'Get Flow 
    Dim PmtFlw As New PromptKeywordOptions(vbCrLf & "DS> Flow Direction:")
    PmtFlw.Keywords.Add("Both")
    PmtFlw.Keywords.Add("Normal")
    PmtFlw.Keywords.Add("Reversed")
    PmtFlw.Keywords.Default = RegGetValue("MapWorks", "FigDrwOfs", "FloDir", "Normal")
    Dim PrmFlw As PromptResult = ActEdt.GetKeywords(PmtFlw)
    If PrmFlw.Status <> PromptStatus.OK And PrmFlw.Status <> PromptStatus.Keyword Then Exit Sub

    '@@@Create offset figures.
    Dim FigOfs As New List(Of ObjectId)
    ' The answers are saved before any offset is made, so they become the defaults even if no
    ' offsets are created.
    RegPutValue("MapWorks", "FigDrwOfs", "FloDir", PrmFlw.StringResult)
    RegPutValue("MapWorks", "FigDrwOfs", "HorDis", PrmSeg1.Value)
    RegPutValue("MapWorks", "FigDrwOfs", "VerDis", PrmSeg2.Value)
    Using Transaction As Transaction = ActDbs.TransactionManager.StartTransaction
      Dim Figure As Curve
      For Each FigId As ObjectId In PrmSelSet.Value.GetObjectIds
        '@@@Get polyline from model space
        Figure = TryCast(FigId.GetObject(OpenMode.ForRead), Curve)
        ' Mline is not derived from Curve, so selected mlines fail the cast and are skipped.
        If Figure Is Nothing Then Continue For

        '@@@Create offset figures
        If PrmFlw.StringResult = "Both" Then
          ' Both runs the offset twice, once with the code "N" and once with "R". A single
          ' direction passes the chosen keyword as it stands.
          FigOfs.AddRange(SupExtCurve.Offsets(Figure, "N", PrmSeg1.Value, PrmSeg2.Value))
          FigOfs.AddRange(SupExtCurve.Offsets(Figure, "R", PrmSeg1.Value, PrmSeg2.Value))
        Else
          FigOfs.AddRange(SupExtCurve.Offsets(Figure, PrmFlw.StringResult, PrmSeg1.Value, PrmSeg2.Value))
        End If
      Next
      ' The commit keeps the entities that the offset calls created.
      Transaction.Commit()
    End Using
  End Sub


  '----------------------------------------------------------------------------
  Public Sub Origin()

    'Set help string
    SupExtEditor.SetCommandHelp(ActEdt, "")

    'Prompt for figure ID.
    Dim PmtEnt As New PromptEntityOptions(vbLf & "DS> Select Figure: ")
    Dim FilSet As New List(Of TypedValue)
    FilSet.Add(New TypedValue(0, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
    Dim PrmEnt As PromptEntityResult = ActEdt.GetEntity(PmtEnt)
    ' The type filter built above is not passed to GetEntity, so any entity can be picked here.
    ' Non-closed ones are rejected below.
    If PrmEnt.Status <> PromptStatus.OK Then Exit Sub

    '@@@Prompt for origin point
    '@@@2:Open the entity (origin) for write.
    Dim Db As Database = Application.DocumentManager.MdiActiveDocument.Database
    Using Transaction As Transaction = Db.TransactionManager.StartTransaction
      ' The figure is opened for write inside the transaction that is committed at the end of the
      ' Using block.
      Dim Figure As Entity = CType(PrmEnt.ObjectId.GetObject(OpenMode.ForWrite), Entity)
      ' Only closed figures can have their origin moved. Other figures get a message and are left
      ' unchanged.
      If SupExtEntity.IsClosed(Figure) Then

        '@@@4:Prompt for an osnap mode to end point.
        'Set osnap to endpoint.
        Dim sOsn As Int16 = Application.GetSystemVariable("OSMODE")
        EchoString(ActEdt, "DS> Osnap set to EndPoint ...", True)
        Application.SetSystemVariable("OSMODE", 1)

        'Prompt for origin point
        Dim PmtPnt As New PromptPointOptions(vbCrLf & "DS> Pick New Origin Point:")
        Dim PrmPnt As PromptPointResult = ActEdt.GetPoint(PmtPnt)
        If PrmPnt.Status = PromptStatus.OK Then
          ' FigOrigin receives the object id and the picked point, not the opened entity. The
          ' system variable is restored whether or not a point was picked.
          GenFigures.FigOrigin(PrmEnt.ObjectId, PrmPnt.Value)
        End If

        'Restore osnap
        Application.SetSystemVariable("OSMODE", sOsn)
      Else
        EchoString(ActEdt, "DS> Selected Figure is Not Closed !!!", True)
      End If

      '@@@Save changes to DB
      Transaction.Commit()
    End Using

  End Sub


  '----------------------------------------------------------------------------
  Public Sub Output()

    'Set help string
    SupExtEditor.SetCommandHelp(ActEdt, "")

    'Prompt for figures
    ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
    Dim FilSet As New List(Of TypedValue)
    FilSet.Add(New TypedValue(0, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
    Dim SelFltr As New SelectionFilter(FilSet.ToArray)
    Dim PrmSelSet As PromptSelectionResult = ActEdt.GetSelection(SelFltr)
    If PrmSelSet.Status <> PromptStatus.OK Then Exit Sub

    'Create output
    Using Transaction As Transaction = ActDbs.TransactionManager.StartTransaction
      ' The grid is disposed when the Using block ends, after PromptOutput has shown it.
      Using Grid As New DataGridView
        'Set grid objects
        Grid.AllowUserToAddRows = False
        Grid.RowHeadersVisible = False
        Grid.Columns.Add("COL000", "Name")
        Grid.Columns.Add("COL001", "Station")
        ' Northing is filled from Y and Easting from X, matching the column order in the point
        ' rows.
        Grid.Columns.Add("COL002", "Northing")
        Grid.Columns.Add("COL003", "Easting")
        Grid.Columns.Add("COL004", "Elevation")
        Grid.Columns.Add("COL005", "Radius")

        'Get a list of Points&Bulges for each polyline
        Dim Figure As Entity
        Dim FigId As ObjectId
        Dim FigDat As List(Of Vertex3d)
        Dim FigNam As String
        Dim Crv As Curve
        For Each FigId In PrmSelSet.Value.GetObjectIds
          Figure = CType(Transaction.GetObject(FigId, OpenMode.ForRead), Entity)
          FigDat = GenFigures.GetData(Figure)
          ' Only the name part of the name and description pair is shown in the figure's header
          ' row.
          FigNam = GenFigures.GetNameDesc(Figure).Item1

          Crv = TryCast(Figure, Curve)

          'Add name row
          Grid.Rows.Add(FigNam, "", "", "", "", "")

          ' A bulge stored at a vertex describes the segment leaving it. The radius row is
          ' therefore written between the previous vertex and the current one.
          Dim PrvBlg As Double = 0 'Previous bulge
          Dim PrvPnt As Point3d = Nothing 'Previous point
          For I As Integer = 0 To FigDat.Count - 1
            Dim Dat As Vertex3d = FigDat(I)

            ' Station is the distance along the curve from its start to this vertex, and is left
            ' blank for figures that are not curves.
            Dim Sta As Object = ""
            ' The station is the distance along the curve to the vertex. For entities that are not
            ' curves it stays an empty string.
            If Crv IsNot Nothing Then Sta = Crv.GetDistAtPoint(Dat.Point)

            'Add point row
            If I > 0 Then
              If PrvBlg <> 0 Then
                Dim SegLen As Double = SupExtMath.Distance(PrvPnt, Dat.Point, False)
                ' The bulge is the tangent of a quarter of the included angle, so Atan times 2
                ' gives half the angle, and the radius is half the chord divided by its sine.
                ' Example: bulge 1 with chord 10 gives Atan(1)*2 = π/2, sin = 1, radius 5.
                Dim BlgRad As Double = Abs((SegLen / 2) / Sin(Atan(Abs(PrvBlg)) * 2))
                Grid.Rows.Add("", "", "", "", "", BlgRad)
              End If
            End If
            ' Each vertex row holds the station, then Y, X and Z, with the name and radius cells
            ' left blank.
            Grid.Rows.Add("", Sta, Dat.Point.Y, Dat.Point.X, Dat.Point.Z, "")

            'Save previous values
            PrvPnt = Dat.Point
            PrvBlg = Dat.Bulge
          Next

        Next

        '@@@Show the grid
        SupExtDataGrid.PromptOutput(Grid)
      End Using

      '@@@Save changes to DB
      Transaction.Commit()
    End Using


  End Sub


End Module
