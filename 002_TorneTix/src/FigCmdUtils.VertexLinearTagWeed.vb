Imports System.Windows.Forms

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface

Imports DotNetSupp

Partial Friend Module FigCmdUtils

#Region "Drop Vertex"

  Public Sub VertexLinear()

    ' Initiate Rules and Actions
    SetCommandHelp(ActEdt, "")

    ' Application/Registry Information
    Dim AppName As String = "FigVtxLin"

    ' Inform user to select figures
    ActEdt.WriteMessage(ControlChars.Lf & "DS> Select Figures ...")

    ' Create selection filter
    Dim Flt As SelectionFilter
    Dim LstDxf As New List(Of TypedValue)
    LstDxf.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
    Flt = New SelectionFilter(LstDxf.ToArray)

    ' Execute the selection
    Dim Sel As PromptSelectionResult = ActEdt.GetSelection(Flt)
    If Sel.Status <> PromptStatus.OK Then Exit Sub

    ' Get deflection tolerance
    Dim pdo As PromptDoubleOptions = New PromptDoubleOptions(ControlChars.CrLf & "DS> Deflection Tolerance:")
    ' The default comes from the registry under this command's app name, falling back to 0.05.
    pdo.DefaultValue = CDbl(GenRegistry.RegGetValue("MapWorks", AppName, "DefTol", 0.05))
    Dim pDoubleResult As PromptDoubleResult = ActEdt.GetDouble(pdo)
    If pDoubleResult.Status <> PromptStatus.OK Then Exit Sub
    ' The tolerance is stored only after an accepted entry and becomes the next default.
    GenRegistry.RegPutValue("MapWorks", AppName, "DefTol", pDoubleResult.Value)

    ' Get list of elements in selection set as object ids
    Dim Oids As List(Of ObjectId) = New List(Of ObjectId)(Sel.Value.GetObjectIds())

    ' Start transaction
    Using Tr1 As Transaction = ActDbs.TransactionManager.StartTransaction

      ' Loop through each figure in selection
      Dim EntOid As ObjectId, Ent As Entity, LstVtx As List(Of Vertex3d)
      For Each EntOid In Sel.Value.GetObjectIds

        ' Evaluate Figure
        Dim LstInd As New List(Of Integer)

        ' Get the entity
        Ent = CType(Tr1.GetObject(EntOid, OpenMode.ForRead), Entity)
        LstVtx = GenFigures.GetData(Ent)

        ' Loop through all points
        Dim Point As Point3d, sng1 As Double, sng0 As Double, sng2 As Double, ptsLast As New Point3d
        Dim indx As Integer
        For indx = 0 To LstVtx.Count - 1
          Point = LstVtx.Item(indx).Point
          ' The first and last vertices are never tested, so both endpoints always survive. A
          ' figure with fewer than three vertices is left unchanged.
          If indx > 0 AndAlso indx < LstVtx.Count - 1 Then
            Dim ptsCurr As Point3d = LstVtx.Item(indx + 1).Point
            ' The azimuth back to the previous vertex, turned 180 degrees, is compared with the
            ' azimuth to the next vertex. With the previous vertex due west and the next due east,
            ' the two agree and the vertex is flagged.
            sng0 = SupExtMath.Azimuth(Point, ptsLast)
            sng1 = AzimuthNormal(GenDouble.Add(sng0, 180))
            sng2 = SupExtMath.Azimuth(Point, ptsCurr)
            If FuzzEqual(sng1, sng2, pDoubleResult.Value) = True Then
              LstInd.Add(indx)
            End If
          End If
          ' ptsLast is updated even for vertices flagged for removal. Each vertex is therefore
          ' tested against its original neighbours, not the thinned line. A run of small bends can
          ' all be dropped even when their combined bend exceeds the tolerance.
          ptsLast = Point
        Next indx

        ' Remove the points
        If LstInd.Count > 0 Then

          ' Print temporary markers at the removed vertices
          If DisGlyTog = True Then

            ' Print temporary marker
            For Each indx In LstInd
              ' Markers must be drawn before the removal loop, since LstInd indexes the unmodified
              ' list.
              DrawDot(ActEdt, LstVtx.Item(indx).Point, 4)
            Next

            ' Print helper
            EchoString(ActEdt, "DS> Use GMCLEAR to remove temporary markers !!!", True)
          End If

          ' Iterate backwards and remove points
          LstInd.Reverse()
          ' LstInd was built in ascending order, and the Reverse above makes removal run from the
          ' highest index down. Removing from the top leaves each lower index still pointing at
          ' its original vertex.
          For Each indx In LstInd
            LstVtx.RemoveAt(indx)
          Next

          ' Save the points
          SetData(Ent, LstVtx)

        End If

      Next EntOid

      ' Commit the respective transaction
      Tr1.Commit()

    End Using

  End Sub

#End Region

#Region "Edit Tags"

  Public Sub VertexTagEdit()

    ' Initiate Rules and Actions
    SetCommandHelp(ActEdt, "")

    ' Inform user to select figures
    ActEdt.WriteMessage(ControlChars.Lf & "DS> Select Figures ...")

    ' Create selection filter
    Dim Flt As SelectionFilter
    Dim LstDxf As New List(Of TypedValue)
    LstDxf.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
    Flt = New SelectionFilter(LstDxf.ToArray)

    ' Execute the selection
    Dim Sel As PromptSelectionResult = ActEdt.GetSelection(Flt)
    If Sel.Status <> PromptStatus.OK Then Exit Sub

    ' Application id and list of created tags
    Dim AppId As String = "DSMW_TEMPTAG"
    ' Every created tag is tracked here so Decimals can reformat them all and the exit step can
    ' erase them.
    Dim LstOid As New List(Of ObjectId)

    ' Default display options
    Dim Prec As Integer = CInt(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("LUPREC"))

    ' Start transaction
    Using Tr1 As Transaction = ActDbs.TransactionManager.StartTransaction

      ' Get the db and add the appid
      Dim Ms As BlockTableRecord = ModelSpace(ActDbs(), OpenMode.ForWrite)
      ' The app id must be registered before XdataSet. Xdata under an unregistered name is
      ' rejected by the drawing.
      RegAppAdd(ActDbs, AppId)

      ' Loop through each figure in selection
      Dim Oid As ObjectId, Ent As Entity, LstVtx As List(Of Point3d)
      For Each Oid In Sel.Value.GetObjectIds

        ' Get the entity
        Ent = CType(Oid.GetObject(OpenMode.ForRead), Entity)
        LstVtx = Vertex3dList.Points(GenFigures.GetData(Ent))

        ' Loop through every vertex and display the elevation
        Dim Indx As Integer
        For Indx = 0 To LstVtx.Count - 1

          ' Create a new MText object for each vertex
          Using MT As MText = New MText
            MT.SetDatabaseDefaults()
            MT.Location = LstVtx.Item(Indx)
            MT.Contents = LstVtx.Item(Indx).Z.ToString("F" & Prec.ToString)
            Ms.AppendEntity(MT)
            Tr1.AddNewlyCreatedDBObject(MT, True)
            ' The xdata layout is fixed by position: app name, handle of the source figure, vertex
            ' index. XdataGet is read back by those same positions.
            Dim DxfKnd(2) As Short
            Dim DxfVal(2) As Object
            DxfKnd(0) = DxfCode.ExtendedDataRegAppName
            DxfVal(0) = AppId
            DxfKnd(1) = DxfCode.ExtendedDataHandle
            DxfVal(1) = Oid.Handle
            DxfKnd(2) = DxfCode.ExtendedDataInteger32
            DxfVal(2) = Indx
            XdataSet(MT, DxfKnd, DxfVal)
            LstOid.Add(MT.ObjectId)
          End Using

        Next

      Next

      ' Commit the respective transaction
      Tr1.Commit()

    End Using

    ' Let's do the modification
    Dim Done As Boolean = False

    ' Start temporary repetitive loop
    While Done = False

      ' Create the entity prompt and allow restart if needed
      Dim PEO0 As PromptEntityOptions = New PromptEntityOptions(ControlChars.Lf & "DS> Select Tag or :")
      PEO0.Keywords.Add("Copy")
      PEO0.Keywords.Add("Decimals")
      PEO0.Keywords.Add("Move")
      PEO0.Keywords.Add("Rotate")
      PEO0.Keywords.Add("eXit")
      PEO0.Keywords.Default = "eXit"
      PEO0.SetRejectMessage("DS> Selected Object Was Not Mtext !!!")
      ' True means exact MText only; derived classes are rejected.
      PEO0.AddAllowedClass(GetType(MText), True)
      ' Enter or cancel returns neither OK nor Keyword, which falls through to the branch that
      ' ends the loop.
      PEO0.AllowNone = True

      ' Get the tag selection
      Dim PEO1 As PromptEntityResult = ActEdt.GetEntity(PEO0)

      ' Validate the selection
      If PEO1.Status = PromptStatus.OK Then

        ' Start transaction
        Using Tr1 As Transaction = ActDbs.TransactionManager.StartTransaction

          ' Get the mtext entity and its extension values
          Dim Mt As MText = CType(PEO1.ObjectId.GetObject(OpenMode.ForWrite), MText)
          Dim DxfKnd() As Short = Nothing
          Dim DxfVal() As Object = Nothing
          If XdataGet(Mt, AppId, DxfKnd, DxfVal) Then

          ' Evaluate the elevation point to be modified
          Dim PntOid As ObjectId = ObjMix2Oid(DxfVal(1))
          Dim Ent As Entity = CType(PntOid.GetObject(OpenMode.ForRead), Entity)
          Dim LstZ As List(Of Double) = Vertex3dList.Elevations(GenFigures.GetData(Ent))
          ' Index must still fall within the figure's current elevation list. It is the vertex
          ' position recorded when the tag was made.
          Dim Index As Integer = CInt(DxfVal(2))

          ' Get the new elevation
          Dim PDO As PromptDoubleOptions = New PromptDoubleOptions(ControlChars.CrLf & "DS> New Elevation:")
          PDO.DefaultValue = LstZ.Item(Index)
          Dim PDR As PromptDoubleResult = ActEdt.GetDouble(PDO)
          If PDR.Status = PromptStatus.OK Then
            LstZ.Item(Index) = PDR.Value
            SetElevList(Ent, LstZ)
            Mt.Contents = PDR.Value.ToString("F" & Prec.ToString)
            SetElevAbsolute(Mt.Location, PDR.Value)
          End If
          End If

          ' Commit the respective transaction
          Tr1.Commit()

        End Using

      Else

        ' Determine the keyword tapped
        If PEO1.Status = PromptStatus.Keyword Then

          ' Get the keyword
          Dim Kwrd As String = PEO1.StringResult

          Select Case Kwrd

            Case "Copy"

              ' Get the point
              Dim PPO As PromptPointOptions = New PromptPointOptions(ControlChars.CrLf & "DS> Copy Point Elev:")
              Dim PPR As PromptPointResult = ActEdt.GetPoint(PPO)
              If PPR.Status = PromptStatus.OK Then
                Clipboard.Clear()
                Clipboard.SetText(CStr(PPR.Value.Z))
                EchoString(ActEdt, "DS> Value of (" & CStr(PPR.Value.Z) & ") copyied to clipboard", True)
              End If

            Case "Decimals"

              ' Get the decimal places to use
              Dim PIO As PromptIntegerOptions = New PromptIntegerOptions(ControlChars.CrLf & "DS> Decimal Places:")
              PIO.DefaultValue = Prec
              Dim PIR As PromptIntegerResult = ActEdt.GetInteger(PIO)
              ' An unchanged precision skips rewriting every tag.
              If PIR.Status = PromptStatus.OK AndAlso PIR.Value <> Prec Then

                ' Get new precision value
                Prec = PIR.Value

                ' Start transaction
                Using Tr1 As Transaction = ActDbs.TransactionManager.StartTransaction

                  ' Loop accordingly
                  Dim Oid As ObjectId, Tmt As MText
                  For Each Oid In LstOid
                    Tmt = CType(Oid.GetObject(OpenMode.ForWrite), MText)
                    ' This reformats from each tag's own Location.Z, which starts equal to its
                    ' vertex elevation. For example, Z 102.3456 at precision 2 reads "102.35".
                    Tmt.Contents = Tmt.Location.Z.ToString("F" & Prec.ToString)
                  Next Oid

                  ' Commit the respective transaction
                  Tr1.Commit()

                End Using

              End If

            Case "Move"

              ' Get the point selection
              Dim LstDxfTag As New List(Of TypedValue)
              LstDxfTag.Add(New TypedValue(DxfCode.Start, "MTEXT"))
              ' The xdata filter limits Move and Rotate to MText carrying the temporary tag app
              ' id.
              LstDxfTag.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppId))
              Dim FltTag As SelectionFilter = New SelectionFilter(LstDxfTag.ToArray)
              Dim SelTag As PromptSelectionResult = ActEdt.GetSelection(FltTag)
              If SelTag.Status = PromptStatus.OK Then
                Dim PPO As PromptPointOptions = New PromptPointOptions(ControlChars.CrLf & "DS> Starting Point:")
                Dim PPR As PromptPointResult = ActEdt.GetPoint(PPO)
                If PPR.Status = PromptStatus.OK Then
                  Using Tr1 As Transaction = ActDbs.TransactionManager.StartTransaction
                    DragMove(ActEdt, SelTag.Value, PPR.Value)
                    Tr1.Commit()
                  End Using
                End If
              End If

            Case "Rotate"

              ' Get the point selection
              Dim LstDxfTag As New List(Of TypedValue)
              LstDxfTag.Add(New TypedValue(DxfCode.Start, "MTEXT"))
              LstDxfTag.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppId))
              Dim FltTag As SelectionFilter = New SelectionFilter(LstDxfTag.ToArray)
              Dim SelTag As PromptSelectionResult = ActEdt.GetSelection(FltTag)
              If SelTag.Status = PromptStatus.OK Then
                Dim PDO As PromptDoubleOptions = New PromptDoubleOptions(ControlChars.CrLf & "DS> New Angle (Azimuth):")
                Dim PDR As PromptDoubleResult = ActEdt.GetDouble(PDO)
                If PDR.Status = PromptStatus.OK Then
                  ' The typed azimuth is converted to the math-angle convention that
                  ' MText.Rotation uses.
                  Dim NewAng As Double = Azimuth2Math(PDR.Value)
                  Using Tr1 As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim Oid As ObjectId, Mt As MText
                    For Each Oid In SelTag.Value.GetObjectIds
                      Mt = CType(Oid.GetObject(OpenMode.ForWrite), MText)
                      Mt.Rotation = NewAng
                    Next Oid
                    Tr1.Commit()
                  End Using
                End If
              End If

            Case "eXit"

              ' Exit the while statement
              Done = True

          End Select

        Else

          ' Exit the while statement
          Done = True

        End If

      End If

    End While

    ' Start transaction
    Using Tr1 As Transaction = ActDbs.TransactionManager.StartTransaction

      ' Delete all the temporary tags inside this transaction
      ObjectErase(ActDbs, LstOid)
      ' Tags are erased in their own committed transaction before the app id is removed. At that
      ' point no entity still carries xdata under that name.
      Tr1.Commit()

    End Using

    ' Start transaction
    Using Tr1 As Transaction = ActDbs.TransactionManager.StartTransaction

      ' Remove the application id from drawing
      RegAppDel(ActDbs, AppId)

      ' Commit the respective transaction
      Tr1.Commit()

    End Using

  End Sub

#End Region

#Region "Weed Vertices"

  Public Sub VertexWeed()

    ' Initiate Rules and Actions
    SetCommandHelp(ActEdt, "")

    ' Inform user to select figures
    EchoString(ActEdt, "DS> Warning: Removes arc segments contained in polylines.", True)
    ActEdt.WriteMessage(ControlChars.Lf & "DS> Select Figures ...")

    ' Create selection filter
    Dim Flt As SelectionFilter
    Dim LstDxf As New List(Of TypedValue)
    LstDxf.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
    Flt = New SelectionFilter(LstDxf.ToArray)

    ' Execute the selection
    Dim Sel As PromptSelectionResult = ActEdt.GetSelection(Flt)
    If Sel.Status <> PromptStatus.OK Then Exit Sub

    ' Get deflection angle
    Dim PDO As PromptDoubleOptions
    PDO = New PromptDoubleOptions(ControlChars.CrLf & "DS> Deflection Angle:")
    PDO.AllowNone = True
    PDO.DefaultValue = CDbl(GenRegistry.RegGetValue("MapWorks", "FigVtxWed", "DefAng", 2.0))
    Dim pDoubleAng As PromptDoubleResult = ActEdt.GetDouble(PDO)
    If pDoubleAng.Status <> PromptStatus.OK Then Exit Sub

    ' Get distance threshold
    Dim PDT As PromptDoubleOptions
    PDT = New PromptDoubleOptions(ControlChars.CrLf & "DS> Minimum Distance:")
    PDT.AllowNone = True
    PDT.DefaultValue = CDbl(GenRegistry.RegGetValue("MapWorks", "FigVtxWed", "MinDis", 5.0))
    Dim pDoubleMin As PromptDoubleResult = ActEdt.GetDouble(PDT)
    If pDoubleMin.Status <> PromptStatus.OK Then Exit Sub

    ' Get distance threshold limit
    Dim pdl As PromptDoubleOptions
    pdl = New PromptDoubleOptions(ControlChars.CrLf & "DS> Maximum Distance:")
    pdl.AllowNone = True
    pdl.DefaultValue = CDbl(GenRegistry.RegGetValue("MapWorks", "FigVtxWed", "MaxDis", 10.0))
    Dim pDoubleMax As PromptDoubleResult = ActEdt.GetDouble(pdl)
    If pDoubleMax.Status <> PromptStatus.OK Then Exit Sub

    ' Record input
    GenRegistry.RegPutValue("MapWorks", "FigVtxWed", "DefAng", pDoubleAng.Value)
    GenRegistry.RegPutValue("MapWorks", "FigVtxWed", "MinDis", pDoubleMin.Value)
    GenRegistry.RegPutValue("MapWorks", "FigVtxWed", "MaxDis", pDoubleMax.Value)

    ' Initialize variables to hold counts
    Dim NewLen As UInt32, OldLen As UInt32, pcnt As Single

    ' Start transaction
    Using Tr1 As Transaction = ActDbs.TransactionManager.StartTransaction
      Dim BtrMspace As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

      Dim Oid As ObjectId, Ent As Entity, Pnts As List(Of Point3d)
      For Each Oid In Sel.Value.GetObjectIds

        ' Get the entity
        Ent = CType(Tr1.GetObject(Oid, OpenMode.ForWrite), Entity)
        Pnts = Vertex3dList.Points(GenFigures.GetData(Ent))
        ' OldLen and NewLen both count every selected figure; figures that fail MultiPoint keep
        ' their vertex count. Both are UInt32, yet VB's / yields Double, so the later percentage isn't
        ' truncated. For example, 200 to 150 vertices gives 25.0%. With no vertices at all, 0/0
        ' yields NaN rather than an error.
        OldLen += Pnts.Count

        ' Weed only Polygon style figures
        If MultiPoint(Ent) = True Then
          Dim LstVtx As New List(Of Vertex3d)

          ' The weed approach
          Weed(Pnts, pDoubleAng.Value, pDoubleMin.Value, pDoubleMax.Value)
          For Each Pt1 As Point3d In Pnts
            ' Vertices are rebuilt from bare points, so arc segments are not carried over, hence
            ' the warning shown at the start.
            LstVtx.Add(New Vertex3d(Pt1))
          Next

          ' Set the data on the entity
          SetData(Ent, LstVtx)

        End If
        NewLen += Pnts.Count

      Next

      ' Commit the changes and dispose of the transaction
      Tr1.Commit()

    End Using

    ' Calculate percentage change
    pcnt = CSng((1 - NewLen / OldLen) * 100)

    ' Now print a message to the screen
    EchoString(ActEdt, "DS> Weeded " & OldLen.ToString & " vertices to " & NewLen.ToString & " vertices ... " & Format(pcnt, "0.0") & "% Reduction", True)

  End Sub

#End Region

End Module
