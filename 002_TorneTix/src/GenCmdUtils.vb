' Adds drawing commands that act on the active drawing: outlining surface files as labelled boxes,
' exporting and importing ASCII point lists, rotating model space, scaling by a unit conversion or
' by separate X, Y and Z factors, a three-point coordinate transformation, importing layers and
' block symbols from an .fxl XML file, converting a typed value between units, and stepping
' through named views. The commands that change the drawing open one transaction on the active
' database, make all their edits inside it and commit once at the end. Several commands keep their
' last answers in registry sections and offer them as defaults on the next run. The only state
' kept between calls is the current view name, which the view command reads and moves.
Imports System.IO
Imports System.Text
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Xml

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors

Imports DotNetSupp
Imports DotNetSupp.GenFile
Imports DotNetSupp.GenStream
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenFormat
Imports DotNetSupp.GenSystem
Imports DotNetSupp.GenWindowsForms
Imports DotNetSupp.GenDouble
Imports DotNetSupp.GenRegistry

Public Module GenCmdUtils

#Region " Variable(s) "

  ''' <summary>
  ''' Name of the view the view command treats as current. It persists for the session between runs
  ''' of ViewFrameViews. Previous and Next act only when it is non-empty and move it to the
  ''' neighbouring name in the sorted view list. Restore looks it up exactly as it stands.
  ''' </summary>
  Private CurVueNam As String = ""

#End Region

#Region " FileExtents Sub() "

  ''' <summary>
  ''' Draws one closed box per chosen surface file (point cloud, grid or TIN) around its plan
  ''' extents, extruded from its highest to its lowest elevation. A centred MText label gives the
  ''' file name, its size, its elevation range, its point count and its projection code. Corners are
  ''' reprojected into the drawing's projection when both projection codes are known.
  ''' </summary>
  Public Sub FileExtents()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    With New OpenFileDialog
      Dim Filters As New List(Of String)
      ' The import filters of the three surface readers are merged and sorted as strings, so the
      ' dialog lists them alphabetically and not grouped by reader.
      Filters.AddRange(CloudSupport.CldImportFilters.ToArray())
      Filters.AddRange(GridSupport.GrdImportFilters.ToArray())
      Filters.AddRange(TinSupport.TinImportFilters.ToArray())
      Filters.Sort()

      .Filter = ExtFilters(Filters)
      .Title = "Select Surface Files"
      .Multiselect = True

      ' The drawing's projection code is read once, before any file is opened. If it is not valid,
      ' no file's corners are reprojected, whatever code the file carries.
      Dim TarPrjCod As String = Project.DwgCodeGet()

      If (.ShowDialog = Windows.Forms.DialogResult.OK) Then
        ' The progress maximum is the upper bound of the file array, so three files give a maximum
        ' of 2. Only files that produce valid extents bump it.
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", .FileNames.GetUpperBound(0))

        '   Start a transaction
        '
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
          ' Model space stays open for write for the whole loop, so every box and label from every
          ' file goes into the same block record under one transaction.
          Dim BlkRecCad As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
          ' Zero start and end width for every vertex, so the box edges are drawn with no width.
          Const VerDif As UInteger = 0UI

          For Each ScnFil As String In .FileNames
            ' Reset for each file. A count left at 0 leaves the Points line out of the label.
            Dim PntCnt As UInteger = 0&
            Dim SrcPrjCod As String = ""
            Dim PntRng3d As New Extents3d

            ' The reader is chosen by whichever filter list first contains the file's extension,
            ' tested in the order cloud, grid, TIN. An extension matching none leaves the extents
            ' at their default value.
            If (ExtContains(CloudSupport.CldImportFilters, Path.GetExtension(ScnFil))) Then
              ' The cloud reader is disposed as soon as its extents, header count and project code
              ' have been copied out.
              Using SurFile As New CloudFile
                SurFile.Import(ScnFil, True)
                PntRng3d = SurFile.Extents
                PntCnt = SurFile.HeaderCount
                SrcPrjCod = SurFile.ProjectCode
              End Using
            ElseIf (ExtContains(GridSupport.GrdImportFilters, Path.GetExtension(ScnFil))) Then
              Dim GrdFil As New GridFile
              GrdFil.Import(ScnFil, True)
              ' Values are copied only from a grid that reports itself valid. Otherwise the
              ' extents, count and code keep their defaults.
              If GrdFil.IsValid Then
                PntRng3d = GrdFil.Extents
                ' The point count is rows times columns, multiplied before the conversion to
                ' unsigned. For example, 200 rows by 150 columns gives 30000.
                PntCnt = CUInt(GrdFil.RowCount * GrdFil.ColumnCount)
                SrcPrjCod = GrdFil.ProjectCode
              End If
            ElseIf (ExtContains(TinSupport.TinImportFilters, Path.GetExtension(ScnFil))) Then
              Dim TinFil As New TinFile
              TinFil.Import(ScnFil, True)
              PntRng3d = TinFil.Extents
              PntCnt = CUInt(TinFil.PointCount)
              SrcPrjCod = TinFil.ProjectCode
            End If

            ' Only files whose extents pass this test get a box, a label and a progress bump. Any
            ' other file is passed over silently.
            If (SupExtExtents3d.IsValid(PntRng3d)) Then
              ' Corner points of the plan extents. The drawing loop below reads indices 0 to 3, so
              ' four corners are expected here.
              Dim Points2d As Collections.Generic.List(Of Point3d) = SupExtExtents3d.Points2D(PntRng3d)

              If IsValid(TarPrjCod) Then
                ' When the file itself carries no projection code, one is looked up from the file
                ' path before deciding whether to reproject.
                If (IsInvalid(SrcPrjCod)) Then SrcPrjCod = Project.FindProjection(ScnFil)

                If IsValid(SrcPrjCod) Then
                  ' Only the plan corners are transformed from the source to the target
                  ' projection. The elevation and thickness below still come from the
                  ' untransformed Z range.
                  Points2d = Project.TransformPoints(SrcPrjCod, TarPrjCod, Points2d)
                End If
              End If

              Dim SurInf As String = Path.GetFileNameWithoutExtension(ScnFil)
              ' Width, height and depth are formatted to two decimals. For extents (0,0,10) to
              ' (120.5,80,14) the first label line becomes "(120.50w 80.00h4.00d)", with no space
              ' before the depth.
              Dim XLength As String = Format(PntRng3d.MaxPoint.X - PntRng3d.MinPoint.X, "0.00")
              Dim YHeight As String = Format(PntRng3d.MaxPoint.Y - PntRng3d.MinPoint.Y, "0.00")
              Dim ZDepth As String = Format(PntRng3d.MaxPoint.Z - PntRng3d.MinPoint.Z, "0.00")
              SurInf += vbCrLf & "(" & XLength & "w " & YHeight & "h"
              ' The depth test runs on the text rounded to two decimals, so a depth under 0.005
              ' shows no "d" part. The range line below tests the raw difference and can still
              ' appear.
              If (Math.Abs(ToDouble(ZDepth)) > 0) Then SurInf += ZDepth & "d"
              SurInf += ")"
              ' The elevation range line is added only when the surface has some vertical extent.
              ' For the example above it reads "10.00 to 14.00".
              If PntRng3d.MaxPoint.Z - PntRng3d.MinPoint.Z > 0 Then
                SurInf += vbCrLf & Format(PntRng3d.MinPoint.Z, "0.00") & " to " &
                                   Format(PntRng3d.MaxPoint.Z, "0.00")
              End If
              If PntCnt > 0 Then
                SurInf += vbCrLf & "(" & Format(PntCnt, "0") & ") Points"
              End If
              If IsValid(SrcPrjCod) Then
                SurInf += vbCrLf & SrcPrjCod
              End If

              ' The Using block disposes only the managed wrapper. The polyline has already been
              ' handed to the database and the transaction by that point, so it stays in the
              ' drawing.
              Using VerBnd As New Polyline(4)
                VerBnd.SetDatabaseDefaults()

                For Indx As Integer = 0 To 3
                  VerBnd.AddVertexAt(Indx, SupExtPoint3d.To2D(Points2d(Indx)), 0, VerDif, VerDif)
                Next Indx
                ' The elevation sits at the maximum Z, and a negative thickness extrudes the
                ' outline down to the minimum Z. For Z 10 to 14 this gives an elevation of 14 and
                ' a thickness of -4, and a flat surface gives a thickness of 0.
                VerBnd.Elevation = PntRng3d.MaxPoint.Z
                VerBnd.Thickness = 0# - (PntRng3d.MaxPoint.Z - PntRng3d.MinPoint.Z)
                VerBnd.Closed = True
                BlkRecCad.AppendEntity(VerBnd)
                Trans.AddNewlyCreatedDBObject(VerBnd, True)

                Using ObjTxt As New MText
                  ObjTxt.SetDatabaseDefaults()
                  ObjTxt.Attachment = AttachmentPoint.MiddleCenter
                  ' The label is anchored at its middle centre and placed at the centre of the
                  ' box's extents. This is read after the box has been appended.
                  ObjTxt.Location = SupExtExtents3d.Center(VerBnd.GeometricExtents)
                  ' MText takes \P as its paragraph break, so the CRLF separators built above are
                  ' converted before the contents are set.
                  ObjTxt.Contents = SurInf.Replace(vbCrLf, "\P")

                  ' The text is scaled so its width is three quarters of the box width, measured
                  ' at its default size. A box 120.5 wide with text 40 wide gives a scale of about
                  ' 2.26, applied about the label's location.
                  Dim TxtScl As Double = ((VerBnd.GeometricExtents.MaxPoint.X - VerBnd.GeometricExtents.MinPoint.X) / ObjTxt.ActualWidth) * 0.75
                  ObjTxt.TransformBy(Matrix3d.Scaling(TxtScl, ObjTxt.Location))

                  BlkRecCad.AppendEntity(ObjTxt)
                  Trans.AddNewlyCreatedDBObject(ObjTxt, True)
                  ' One progress bump for each file that produced a box and a label.
                  SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                End Using
              End Using
            End If
          Next ScnFil

          ' One commit adds the boxes and labels for all the files together. If an exception
          ' escapes the loop, none of them are kept.
          Trans.Commit()
        End Using

        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
      End If
    End With
  End Sub

#End Region

#Region " PointExport() Sub "

  ''' <summary>
  ''' Writes every point that SupExtTransform.GetPoints returns for each selected entity to a text
  ''' file, one point per line. The coordinate order and the separator depend on which filter the
  ''' user picks in the save dialog.
  ''' </summary>
  Public Sub PointExport()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    ' The selection is taken before the dialog opens. Any status other than OK ends the command
    ' without asking for a file.
    Dim Resulta = SupExtEditor.ActEdt.GetSelection()
    If (Resulta.Status <> PromptStatus.OK) Then Return

    With New SaveFileDialog
      ' All four filter entries share the same extensions, so only the chosen FilterIndex (1 to 4)
      ' matters. It picks X,Y,Z, X Y Z, Y,X,Z or Y X Z.
      .Filter = "Ascii X,Y,Z File|*.asc;*.csv;*.txt" &
                "|Ascii X Y Z File|*.asc;*.csv;*.txt" &
                "|Ascii Y,X,Z File|*.asc;*.csv;*.txt" &
                "|Ascii Y X Z File|*.asc;*.csv;*.txt"
      .Title = "Select Data File"

      If (.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
          ' An existing file is overwritten rather than appended to. The file is written in the
          ' system's default encoding.
          Using SepAsc As New StreamWriter(.FileName, False, System.Text.Encoding.Default)

            '   Loop through selected entities
            '
            For Each EntId As ObjectId In Resulta.Value.GetObjectIds()
              Dim Entity As Entity = EntId.GetObject(OpenMode.ForRead)
              ' Points come from SupExtTransform.GetPoints by object id. The entity is opened only
              ' for reading and its id is the same as EntId.
              Dim PntLst As List(Of Point3d) = SupExtTransform.GetPoints(Entity.ObjectId)

              For Each ptLoc As Point3d In PntLst
                Select Case .FilterIndex
                  ' Values go through String.Format with no format provider, so each number uses
                  ' the current culture's default text form.
                  Case 1 : SepAsc.WriteLine(String.Format("{0},{1},{2}", ptLoc.X, ptLoc.Y, ptLoc.Z))
                  Case 2 : SepAsc.WriteLine(String.Format("{0} {1} {2}", ptLoc.X, ptLoc.Y, ptLoc.Z))
                  Case 3 : SepAsc.WriteLine(String.Format("{0},{1},{2}", ptLoc.Y, ptLoc.X, ptLoc.Z))
                  Case 4 : SepAsc.WriteLine(String.Format("{0} {1} {2}", ptLoc.Y, ptLoc.X, ptLoc.Z))
                End Select
              Next ptLoc
            Next EntId
            SepAsc.Close()
          End Using
          ' Nothing in the drawing changes here. The commit simply ends the read transaction.
          Trans.Commit()
        End Using
      End If
    End With
  End Sub

#End Region

#Region " PointImport() Sub() "

  ''' <summary>
  ''' Reads a delimited text file line by line and adds one DBPoint to model space for each line
  ''' that splits into exactly three fields. The field order and the separator come from the chosen
  ''' filter.
  ''' </summary>
  Public Sub PointImport()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    With New OpenFileDialog
      .Filter = "Ascii X,Y,Z File|*.asc;*.csv;*.txt" &
                "|Ascii X Y Z File|*.asc;*.csv;*.txt" &
                "|Ascii Y,X,Z File|*.asc;*.csv;*.txt" &
                "|Ascii Y X Z File|*.asc;*.csv;*.txt"
      .Title = "Select Data File"

      If (.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
        ' CurPct and LstPct throttle the progress bar to one bump per rise in the reading
        ' percentage. Both start at zero.
        Dim CurPct As Integer
        Dim LstPct As Integer
        Dim XLocVal As Double
        Dim YLocVal As Double
        Dim ZLocVal As Double
        Dim StrLst As List(Of String)

        '   Get ready for reporting progress
        '
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Reading: ", 100)

        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
          Dim BlkRecCad As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

          Using SepAsc As New StreamReader(.FileName, System.Text.Encoding.Default)
            ' Peek returns -1 at the end of the stream, so the loop reads every line, including
            ' the last line when it has no line break.
            While SepAsc.Peek >= 0
              Dim StrInp As String = SepAsc.ReadLine()

              StrLst = New List(Of String)
              Select Case .FilterIndex
                ' Comma formats split on the comma alone. A line with a trailing comma gives four
                ' fields and is skipped by the count test below.
                Case 1, 3 : StrLst.AddRange(StrInp.Split(CType(",", Char)))
                Case 2, 4
                  ' Tabs are turned into spaces so tab-separated lines split on the space the same
                  ' way as space-separated ones. StripDouble runs before the split.
                  StrInp = StrInp.Replace(vbTab, " ")
                  StrInp = StripDouble(StrInp)
                  StrLst.AddRange(StrInp.Split(CType(" ", Char)))
              End Select

              ' A line that does not give exactly three fields is skipped without a message. A
              ' blank line splits into one empty field, so it is skipped too.
              If (StrLst.Count = 3) Then
                Select Case .FilterIndex
                  Case 1, 2
                    ' For the X-first formats (1 and 2), the first field is X and the second is Y.
                    YLocVal = ToDouble(StrLst(1))
                    XLocVal = ToDouble(StrLst(0))
                  Case 3, 4
                    ' For the Y-first formats (3 and 4), the line "500,200,10" under filter 3
                    ' gives X=200, Y=500, Z=10.
                    YLocVal = ToDouble(StrLst(0))
                    XLocVal = ToDouble(StrLst(1))
                End Select

                ZLocVal = ToDouble(StrLst(2))
                Dim PtLoc As New Point3d(XLocVal, YLocVal, ZLocVal)

                '   Create and add the point
                '
                Using PntEnt As New DBPoint(PtLoc)
                  ' Database defaults such as layer and color are applied before the point is
                  ' appended to model space.
                  PntEnt.SetDatabaseDefaults()
                  BlkRecCad.AppendEntity(PntEnt)
                  Trans.AddNewlyCreatedDBObject(PntEnt, True)
                End Using

              End If

              ' The progress bar is bumped once whenever the percentage rises, even if it rose by
              ' several points since the last check.
              CurPct = Percentage(SepAsc)
              If (CurPct > LstPct) Then
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                LstPct = CurPct
              End If
            End While

            SepAsc.Close()
          End Using

          ' All points from the file are committed together at the end of reading.
          Trans.Commit()
        End Using

        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

      End If
    End With
  End Sub

#End Region

#Region " RotateDwg() Sub "

  ''' <summary>
  ''' Rotates every model-space entity on an unlocked layer about an axis parallel to Z through a
  ''' base point. The angle is the target direction minus the source direction, and entities on
  ''' locked layers are counted and reported once.
  ''' </summary>
  Public Sub RotateDwg()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    '   Prompt for source and target directions
    '
    Dim SrcDir As Double = ComSupport.GetDirection(SupExtEditor.ActEdt, "Source Direction", "SrcDir")
    ' GetDirection returns NaN when no direction is given. Either prompt ending this way stops the
    ' command before anything changes.
    If Not Double.IsNaN(SrcDir) Then
      Dim TarDir As Double = ComSupport.GetDirection(SupExtEditor.ActEdt, "Target Direction", "TarDir")
      If Not Double.IsNaN(TarDir) Then

        '   Optionally get base point
        '
        Dim BasPnt As Point3d = Point3d.Origin
        Dim BasOpt As New PromptPointOptions(vbCrLf & "DS> Base Point [0,0]:")
        ' With AllowNone, pressing Enter returns None and keeps the origin as the base point. Only
        ' Cancel aborts.
        BasOpt.AllowNone = True
        Dim BasRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(BasOpt)

        If (BasRes.Status <> PromptStatus.Cancel) Then
          If (BasRes.Status = PromptStatus.OK) Then BasPnt = BasRes.Value

          Dim LckFlg As Boolean = False
          ' The rotation is the target minus the source, computed with Subtract. A source of 0.5
          ' and a target of 1.0 rotate by 0.5 radians, counterclockwise about +Z.
          Dim RotAng As Double = Subtract(TarDir, SrcDir)
          SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("DS> Rotating RAD:[{0}],  DD:[{1}],  DMS:[{2}]", RotAng.ToString("N6"), ToDegrees(RotAng).ToString("N6"), FmtDmsAng(ToDegrees(RotAng), 2).ToString()), True)

          '   Rotate every entity on an unlocked layer
          '
          Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            ' Model space is opened only for reading, because each entity is upgraded on its own
            ' below.
            Dim BlkRecCad As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForRead)

            For Each EntId As ObjectId In BlkRecCad
              Dim Entity As Entity = CType(EntId.GetObject(OpenMode.ForRead), Entity)
              If EntId.IsValid Then
                ' An exception from any single entity is swallowed. That entity stays unrotated
                ' and the loop carries on with the rest.
                Try
                  Dim LayRcd As LayerTableRecord = CType(Entity.LayerId.GetObject(OpenMode.ForRead), LayerTableRecord)
                  If Not LayRcd.IsLocked Then
                    ' The entity was opened for read, so it must be upgraded before TransformBy
                    ' can modify it.
                    Entity.UpgradeOpen()
                    Entity.TransformBy(Matrix3d.Rotation(RotAng, New Vector3d(0.0#, 0.0#, 1.0#), BasPnt))
                  Else
                    ' Entities on locked layers are left as they are. The flag produces a single
                    ' warning after the commit.
                    LckFlg = True
                  End If
                Catch ex As System.Exception
                End Try
              End If
            Next EntId

            Trans.Commit()
          End Using

          If LckFlg Then
            MsgBox("One or More Layers Locked ... Objects Skipped !!!", MsgBoxStyle.Exclamation, "MapWorks")
          End If
        End If
      End If
    End If
  End Sub

#End Region

#Region " ScaleUnits Sub() "

  ''' <summary>
  ''' Lists the known unit codes and asks for the current and the target unit. It then scales a
  ''' selection uniformly about a base point by the factor SupExtUnits.UnitScale gives for that
  ''' pair.
  ''' </summary>
  Public Sub ScaleUnits()
    SupExtEditor.ShowTextScreen(SupExtEditor.ActEdt)

    Dim UniTyp As Integer

    '   Display the Types
    '
    For Each UniTyp In SupExtUnits.UnitList()
      ' Each unit code is right-aligned to three characters, so the listing lines up as "  1.
      ' name".
      SupExtEditor.EchoString(SupExtEditor.ActEdt, RightChars(UniTyp.ToString, 3, " ") & ". " & SupExtUnits.UnitName(UniTyp), True)
    Next UniTyp

    'Default value
    Dim Defaul As Integer = Project.SystemDetails("").UniVal

    '   Prompt for existing units
    '
    Dim PrOpts As New PromptIntegerOptions("DS> Current Units:")
    ' Both unit prompts default to the drawing's unit code. Accepting both defaults gives a factor
    ' of 1 and ends with the abort message.
    PrOpts.DefaultValue = Defaul
    Dim PRes As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(PrOpts)

    If (PRes.Status = PromptStatus.OK) Then
      '   Prompt for new units
      '
      Dim TarOpts As New PromptIntegerOptions("DS> Target Units:")
      TarOpts.DefaultValue = Defaul

      Dim TarRes As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(TarOpts)
      If (TarRes.Status = PromptStatus.OK) Then
        Dim OldTyp As Integer = PRes.Value
        Dim NewTyp As Integer = TarRes.Value

        '   Get scale factor
        '
        Dim UniScl As Double = SupExtUnits.UnitScale(OldTyp, NewTyp)
        ' The factor is compared with exactly 1.0, so any other value, however close, goes on to
        ' the scaling.
        If (Not UniScl.Equals(1.0#)) Then
          '   Display scale factor
          '
          SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Resulting Scale Factor: " & UniScl.ToString, True)

          Dim SetRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection()
          If (SetRes.Status = PromptStatus.OK) Then

            '   Optionally get base point
            '
            Dim BasOpt As New PromptPointOptions(vbCrLf & "DS> Base Point <0.0,0.0,0.0>:")
            BasOpt.AllowNone = True

            Dim BasRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(BasOpt)
            ' Enter (None) is accepted like a picked point, and BasRes.Value is used as the base
            ' point in either case.
            If (BasRes.Status = PromptStatus.OK Or BasRes.Status = PromptStatus.None) Then

              '   Begin a transaction to scale
              '
              Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                For Each EntId As ObjectId In SetRes.Value.GetObjectIds()
                  ' The final True opens entities even when they are on locked layers, so unlike
                  ' RotateDwg this command scales them too. The False skips erased objects.
                  Dim Entity As Entity = Trans.GetObject(EntId, OpenMode.ForWrite, False, True)
                  Entity.TransformBy(Matrix3d.Scaling(UniScl, BasRes.Value))
                Next EntId

                Trans.Commit()
              End Using
            End If
          End If
        Else
          SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Resulting Scale Factor is 1.0, Aborting", True)
        End If
      End If
    End If
  End Sub

#End Region

#Region " ScaleXYZ() Sub() "

  ''' <summary>
  ''' Scales selected entities by separate X, Y and Z factors about a base point. It rewrites each
  ''' entity's points through SupExtTransform instead of applying a matrix, and remembers the
  ''' factors as the next defaults.
  ''' </summary>
  Public Sub ScaleXYZ()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    ' Registry section holding the last X, Y and Z factors. Each defaults to 1 when nothing has
    ' been stored yet.
    Const CmnSec As String = "GenSclXyz"
    Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection()
    If (SelRes.Status = PromptStatus.OK) Then

      '   Optionally get base point
      '
      Dim BasOpt As New PromptPointOptions(vbCrLf & "DS> Base Point <0.0,0.0,0.0>:")
      BasOpt.AllowNone = True
      Dim BasRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(BasOpt)

      If (BasRes.Status = PromptStatus.OK Or BasRes.Status = PromptStatus.None) Then
        Dim ScaXOpt As New PromptDoubleOptions(vbCrLf & "DS> X-Scale Factor:")
        ScaXOpt.DefaultValue = CType(RegGetValue("MapWorks", CmnSec, "HorDef", 1#), Double)
        Dim ScaXRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(ScaXOpt)

        If (ScaXRes.Status = PromptStatus.OK) Then
          Dim ScaYOpt As New PromptDoubleOptions(vbCrLf & "DS> Y-Scale Factor:")
          ScaYOpt.DefaultValue = CType(RegGetValue("MapWorks", CmnSec, "VerDef", 1#), Double)
          Dim ScaYRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(ScaYOpt)

          If (ScaYRes.Status = PromptStatus.OK) Then
            Dim ScaZOpt As New PromptDoubleOptions(vbCrLf & "DS> Z-Scale Factor:")
            ScaZOpt.DefaultValue = CType(RegGetValue("MapWorks", CmnSec, "ElvDef", 1#), Double)
            Dim ScaZRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(ScaZOpt)

            If (ScaZRes.Status = PromptStatus.OK) Then

              ' Factors that are all 1 do nothing. Factors that are all equal are sent to the
              ' uniform scale command instead. Either way the stored defaults are left unchanged.
              If ScaXRes.Value = 1# And ScaYRes.Value = 1# And ScaZRes.Value = 1# Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> All scale factors at 1.0, nothing to do!", True)
              ElseIf ScaXRes.Value = ScaYRes.Value And ScaYRes.Value = ScaZRes.Value Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> All scale factors are equal, use SCALE command!", True)
              Else
                '   Store the current scale factor defaults
                '
                RegPutValue("MapWorks", CmnSec, "HorDef", ScaXRes.Value)
                ' The defaults are saved only when a real non-uniform scale is about to run.
                RegPutValue("MapWorks", CmnSec, "VerDef", ScaYRes.Value)
                RegPutValue("MapWorks", CmnSec, "ElvDef", ScaZRes.Value)

                ' Average XY scale
                '
                Dim SlpElv As Double = DivideBy(GenDouble.Add(ScaXRes.Value, ScaYRes.Value), 2.0#)

                '   Get the Scale
                '
                Dim NewScl As Scale3d = New Scale3d(ScaXRes.Value, ScaYRes.Value, ScaZRes.Value)

                '   Transform entity and set points
                '
                Using Trans As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()

                  '   Loop through each selected entity
                  '
                  For Each EntId As ObjectId In SelRes.Value.GetObjectIds()
                    ' Entities on locked layers are forced open for write, as in ScaleUnits.
                    Dim Entity As Entity = Trans.GetObject(EntId, OpenMode.ForWrite, False, True)
                    Dim PntLst As List(Of Point3d) = SupExtTransform.GetPoints(Entity.ObjectId)

                    ' An entity for which GetPoints returns no points is not changed. Its type
                    ' name is echoed to the command line instead.
                    If (PntLst.Count > 0) Then
                      '   Adjust each point
                      '
                      Dim PntScl As New List(Of Point3d)
                      For Each PntLoc As Point3d In PntLst
                        ' Each point is scaled about the base point by the three factors through
                        ' SupExtPoint3d.ScaleBy, building a new list so the original points stay
                        ' unchanged.
                        PntScl.Add(SupExtPoint3d.ScaleBy(PntLoc, BasRes.Value, NewScl))
                      Next PntLoc

                      SupExtTransform.SetPoints(Entity.ObjectId, PntScl, SlpElv)
                    Else
                      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Request Support for (" & Entity.GetType.Name & ")", True)
                    End If
                  Next EntId

                  Trans.Commit()
                End Using

              End If
            End If
          End If
        End If
      End If
    End If

  End Sub

#End Region

#Region " Transform() Sub "

  ''' <summary>
  ''' Builds a coordinate transformation from three point pairs in an old and a new system, taken
  ''' from three lines, six picked points or the pairs stored by the last run. It then applies the
  ''' transformation to every point of the selected entities. It shows a parameter report and an
  ''' optional per-point shift report, and stores the pairs for recall.
  ''' </summary>
  Public Sub Transform()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    Dim CvtTfm As New CoordTransform
    Const GenSec As String = "ObjCrdTrn"
    Dim SelPnt As New List(Of Point3d)
    Dim NewPnt As New List(Of Point3d)
    ' CanRec records whether an earlier run stored definition points. The Recall keyword is
    ' offered only when it is set.
    Dim CanRec As Boolean = CType(RegGetValue("MapWorks", GenSec, "CanRec", False), Boolean)
    ' Method number 1, 2 or 3 for Affine, Helmert or Sixparm, defaulting to 2. It is passed to
    ' Interpolate.
    Dim CalOpt As Integer = CType(RegGetValue("MapWorks", GenSec, "CalOpt", 2), Integer)

    Dim KeyOpt As New PromptKeywordOptions(vbCrLf & "DS> Transform Method")
    KeyOpt.Keywords.Add("Affine")
    KeyOpt.Keywords.Add("Helmert")
    KeyOpt.Keywords.Add("Sixparm")
    ' Choose is 1-based, so the stored method number selects the matching keyword as the default.
    KeyOpt.Keywords.Default = CType(Choose(CalOpt, "Affine", "Helmert", "Sixparm"), String)
    Dim KeyRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(KeyOpt)

    '   Set Transformation Option from Keyword
    '
    If (KeyRes.Status = PromptStatus.OK) Then
      Dim KeyStr As String = KeyRes.StringResult

      If (KeyStr = "Affine") Then
        CalOpt = 1

      ElseIf (KeyStr = "Helmert") Then
        CalOpt = 2

      ElseIf (KeyStr = "Sixparm") Then
        CalOpt = 3
      End If
      ' The method is saved as soon as it is chosen, even if a later prompt is cancelled.
      RegPutValue("MapWorks", GenSec, "CalOpt", CalOpt)


      '   Prompt for Definition Option
      '
      Dim DefOpt As New PromptKeywordOptions(vbCrLf & "DS> Definition Option")
      DefOpt.Keywords.Add("Lines")
      DefOpt.Keywords.Add("Points")
      If CanRec Then DefOpt.Keywords.Add("Recall")
      DefOpt.Keywords.Default = CType(RegGetValue("MapWorks", GenSec, "DefOpt", "Lines"), String)
      Dim DefRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(DefOpt)

      If (DefRes.Status = PromptStatus.OK) Then
        RegPutValue("MapWorks", GenSec, "DefOpt", DefRes.StringResult)
        Dim DefFlg As Boolean = False

        Select Case DefRes.StringResult

          '   Prompt for (3) definition Lines
          '
          Case "Lines"
            ' For each line, the start point is the old-system point and the end point is the
            ' new-system point. The order in the selection set decides which pair is first, second
            ' and third.
            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select (3) Lines in Desired Order ...")

            Dim TypLst As New List(Of TypedValue)
            TypLst.Add(New TypedValue(DxfCode.Start, "LINE"))

            Dim SelFil As New SelectionFilter(TypLst.ToArray())
            Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFil)

            If (SelRes.Status = PromptStatus.OK) Then
              Dim ObjIds As ObjectId() = SelRes.Value.GetObjectIds()
              ' A 1-based counter mapping the first, second and third selected line to the first,
              ' second and third point pair.
              Dim CurObj As Integer = 1

              ' Exactly three lines are required. Any other count leaves DefFlg false, and the
              ' command reports that the points are not set.
              If (ObjIds.Length = 3) Then

                Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                  Dim SelLin As Line

                  For Each ObjId As ObjectId In ObjIds
                    SelLin = CType(ObjId.GetObject(OpenMode.ForWrite), Line)

                    Select Case CurObj
                      Case 1
                        CvtTfm.FirstPointSystemA = SelLin.StartPoint
                        CvtTfm.FirstPointSystemB = SelLin.EndPoint

                      Case 2
                        CvtTfm.SecondPointSystemA = SelLin.StartPoint
                        CvtTfm.SecondPointSystemB = SelLin.EndPoint

                      Case 3
                        CvtTfm.ThirdPointSystemA = SelLin.StartPoint
                        CvtTfm.ThirdPointSystemB = SelLin.EndPoint
                    End Select
                    CurObj += 1
                  Next ObjId

                  Trans.Commit()
                End Using

                DefFlg = True
              End If

            End If

            '   Prompt for (6) definition Points
            '
          Case "Points"
            ' The six points are asked for in turn: three old, then three new. Any prompt not
            ' ending in OK leaves DefFlg false, and nothing is assigned.
            Dim FstOld As PromptPointResult = SupExtEditor.ActEdt.GetPoint(vbCrLf & "DS> First Point Old System:")
            If (FstOld.Status = PromptStatus.OK) Then
              Dim SndOld As PromptPointResult = SupExtEditor.ActEdt.GetPoint(vbCrLf & "DS> Second Point Old System:")
              If (SndOld.Status = PromptStatus.OK) Then
                Dim TrdOld As PromptPointResult = SupExtEditor.ActEdt.GetPoint(vbCrLf & "DS> Third Point Old System:")
                If (TrdOld.Status = PromptStatus.OK) Then
                  Dim FstNew As PromptPointResult = SupExtEditor.ActEdt.GetPoint(vbCrLf & "DS> First Point New System:")
                  If (FstNew.Status = PromptStatus.OK) Then
                    Dim SndNew As PromptPointResult = SupExtEditor.ActEdt.GetPoint(vbCrLf & "DS> Second Point New System:")
                    If (SndNew.Status = PromptStatus.OK) Then
                      Dim TrdNew As PromptPointResult = SupExtEditor.ActEdt.GetPoint(vbCrLf & "DS> Third Point New System:")
                      If (TrdNew.Status = PromptStatus.OK) Then
                        CvtTfm.FirstPointSystemA = FstOld.Value
                        CvtTfm.FirstPointSystemB = FstNew.Value
                        CvtTfm.SecondPointSystemA = SndOld.Value
                        CvtTfm.SecondPointSystemB = SndNew.Value
                        CvtTfm.ThirdPointSystemA = TrdOld.Value
                        CvtTfm.ThirdPointSystemB = TrdNew.Value
                        DefFlg = True
                      End If
                    End If
                  End If
                End If
              End If
            End If

            '   Get Definition Points from Registry
            '
          Case "Recall"
            ' With nothing stored, both systems receive the same three points (0,0,0), (0,1,0) and
            ' (1,0,0).
            SupExtPoint3d.SetByString(CvtTfm.FirstPointSystemA, CStr(RegGetValue("MapWorks", GenSec, "FPSA", "0,0,0")))
            SupExtPoint3d.SetByString(CvtTfm.FirstPointSystemB, CStr(RegGetValue("MapWorks", GenSec, "FPSB", "0,0,0")))
            SupExtPoint3d.SetByString(CvtTfm.SecondPointSystemA, CStr(RegGetValue("MapWorks", GenSec, "SPSA", "0,1,0")))
            SupExtPoint3d.SetByString(CvtTfm.SecondPointSystemB, CStr(RegGetValue("MapWorks", GenSec, "SPSB", "0,1,0")))
            SupExtPoint3d.SetByString(CvtTfm.ThirdPointSystemA, CStr(RegGetValue("MapWorks", GenSec, "TPSA", "1,0,0")))
            SupExtPoint3d.SetByString(CvtTfm.ThirdPointSystemB, CStr(RegGetValue("MapWorks", GenSec, "TPSB", "1,0,0")))
            DefFlg = True
        End Select

        '   Definition points selected
        '
        If (DefFlg = True) Then

          '   Calculate transformation factors
          '
          CvtTfm.Interpolate(CalOpt)
          ' The report adds 1 to ScaleX and ScaleY, so they are treated as offsets from unity. The
          ' average is their mean plus 1, so 0.002 and 0.004 give 1.003, which is passed to
          ' SetPoints.
          Dim PntAvgScl As Double = GenDoubleExt.Add(MultiplyBy(GenDoubleExt.Add(CvtTfm.ScaleX, CvtTfm.ScaleY), 0.5), 1.0#)

          '   Select objects and get points
          '
          SupExtEditor.ActEdt.WriteMessage("DS> Select Objects ...")

          ' Objects are selected only after the transformation factors are known. Cancelling here
          ' skips the reports and does not store the points for recall.
          Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection()
          If (SelRes.Status = PromptStatus.OK) Then

            '   Transform entity and set points
            '
            Using Trans As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()

              For Each EntId As ObjectId In SelRes.Value.GetObjectIds()
                Dim Entity As Entity = EntId.GetObject(OpenMode.ForWrite)
                Dim ObjPnts As List(Of Point3d) = SupExtTransform.GetPoints(Entity.ObjectId)
                ' SelPnt takes a copy of the points before the transformation. NewPnt takes them
                ' after it. The two lists therefore pair the same vertex at each index for the
                ' point report.
                SelPnt.AddRange(ObjPnts.ToArray)

                '   Perform the translation
                '
                CvtTfm.Transform(ObjPnts)
                NewPnt.AddRange(ObjPnts.ToArray)

                ' The transformed points are written back to the entity together with the average
                ' XY scale.
                SupExtTransform.SetPoints(Entity.ObjectId, ObjPnts, PntAvgScl)
              Next EntId

              Trans.Commit()
            End Using

            '   Generate transformation report
            '
            Using ObjTbl As New DataGridView
              ObjTbl.AllowUserToAddRows = False
              ObjTbl.RowHeadersVisible = False
              ObjTbl.Columns.Add("COL000", "Field")
              ObjTbl.Columns.Add("COL001", "Value")
              ObjTbl.Tag = "Tranformation Report"

              ' An empty first row precedes the report fields.
              ObjTbl.Rows.Add(New Object() {"", ""})
              ObjTbl.Rows.Add(New Object() {"Point1 Old System", SupExtPoint3d.ToStringXYZ(CvtTfm.FirstPointSystemA, "")})
              ObjTbl.Rows.Add(New Object() {"Point2 Old System", SupExtPoint3d.ToStringXYZ(CvtTfm.SecondPointSystemA, "")})
              ObjTbl.Rows.Add(New Object() {"Point3 Old System", SupExtPoint3d.ToStringXYZ(CvtTfm.ThirdPointSystemA, "")})
              ObjTbl.Rows.Add(New Object() {"Point1 New System", SupExtPoint3d.ToStringXYZ(CvtTfm.FirstPointSystemB, "")})
              ObjTbl.Rows.Add(New Object() {"Point2 New System", SupExtPoint3d.ToStringXYZ(CvtTfm.SecondPointSystemB, "")})
              ObjTbl.Rows.Add(New Object() {"Point3 New System", SupExtPoint3d.ToStringXYZ(CvtTfm.ThirdPointSystemB, "")})
              ' The scales are shown as 1 plus the stored offset, matching the average computed
              ' above.
              ObjTbl.Rows.Add(New Object() {"Scale X Axis", GenDouble.Add(CvtTfm.ScaleX, 1.0#).ToString})
              ObjTbl.Rows.Add(New Object() {"Scale Y Axis", GenDouble.Add(CvtTfm.ScaleY, 1.0#).ToString})
              ObjTbl.Rows.Add(New Object() {"Scale Z Axis", GenDouble.Add(CvtTfm.ScaleZ, 1.0#).ToString})
              ObjTbl.Rows.Add(New Object() {"Average XY Scale", PntAvgScl.ToString})
              ' Rotations are converted from radians to degrees for display only.
              ObjTbl.Rows.Add(New Object() {"Rotate X Axis", ToDegrees(CvtTfm.RotationX).ToString})
              ObjTbl.Rows.Add(New Object() {"Rotate Y Axis", ToDegrees(CvtTfm.RotationY).ToString})
              ObjTbl.Rows.Add(New Object() {"Rotate Z Axis", ToDegrees(CvtTfm.RotationZ).ToString})
              ObjTbl.Rows.Add(New Object() {"Transform X Axis", CvtTfm.TranslationX.ToString})
              ObjTbl.Rows.Add(New Object() {"Transform Y Axis", CvtTfm.TranslationY.ToString})
              ObjTbl.Rows.Add(New Object() {"Transform Z Axis", CvtTfm.TranslationZ.ToString})
              SupExtDataGrid.PromptOutput(ObjTbl)
            End Using

            '   Generate point transformation report
            '
            Dim KeyPtr As New PromptKeywordOptions(vbCrLf & "DS> Generate Point Transform Report")
            KeyPtr.Keywords.Add("Yes")
            KeyPtr.Keywords.Add("No")
            KeyPtr.Keywords.Default = "No"
            Dim KeyPtRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(KeyPtr)
            ' The point report is built only for an explicit Yes. Enter takes the default No.
            If (KeyPtRes.Status = PromptStatus.OK AndAlso KeyPtRes.StringResult = "Yes") Then

              '   Generate report
              '
              Using PntTrf As New DataGridView
                PntTrf.AllowUserToAddRows = False
                PntTrf.RowHeadersVisible = False
                PntTrf.Columns.Add("COL000", "OldNorth")
                PntTrf.Columns.Add("COL001", "OldEast")
                PntTrf.Columns.Add("COL002", "NewNorth")
                PntTrf.Columns.Add("COL003", "NewEast")
                PntTrf.Columns.Add("COL004", "Azimuth")
                PntTrf.Columns.Add("COL005", "Distance")
                PntTrf.Tag = "Point Transform Report"

                For RowIdx As Integer = 0 To SelPnt.Count - 1
                  Dim OriPnt As Point3d = SelPnt.Item(RowIdx)
                  Dim TarPnt As Point3d = NewPnt.Item(RowIdx)
                  Dim RowNdx As Integer = PntTrf.Rows.Add

                  ' The columns are North = Y and East = X, both formatted to three decimals, for
                  ' the old and the new position.
                  PntTrf.Item(0, RowNdx).Value = OriPnt.Y.ToString("0.000")
                  PntTrf.Item(1, RowNdx).Value = OriPnt.X.ToString("0.000")
                  PntTrf.Item(2, RowNdx).Value = TarPnt.Y.ToString("0.000")
                  PntTrf.Item(3, RowNdx).Value = TarPnt.X.ToString("0.000")
                  ' Azimuth and distance from each point's old position to its new one show how
                  ' far and in which direction that vertex moved.
                  PntTrf.Item(4, RowNdx).Value = FmtDmsAng(SupExtMath.Azimuth(OriPnt, TarPnt), 0)
                  PntTrf.Item(5, RowNdx).Value = SupExtMath.Distance(OriPnt, TarPnt, False).ToString("0.000")
                Next RowIdx
                SupExtDataGrid.PromptOutput(PntTrf)
              End Using

            End If

            '   Save Option to Registry
            '
            RegPutValue("MapWorks", GenSec, "CanRec", True)
            ' The pairs are stored as XYZ strings that Recall reads back. They are written only
            ' after objects were selected, so an earlier run's stored pairs survive a cancelled
            ' selection.
            RegPutValue("MapWorks", GenSec, "FPSA", SupExtPoint3d.ToStringXYZ(CvtTfm.FirstPointSystemA, ""))
            RegPutValue("MapWorks", GenSec, "FPSB", SupExtPoint3d.ToStringXYZ(CvtTfm.FirstPointSystemB, ""))
            RegPutValue("MapWorks", GenSec, "SPSA", SupExtPoint3d.ToStringXYZ(CvtTfm.SecondPointSystemA, ""))
            RegPutValue("MapWorks", GenSec, "SPSB", SupExtPoint3d.ToStringXYZ(CvtTfm.SecondPointSystemB, ""))
            RegPutValue("MapWorks", GenSec, "TPSA", SupExtPoint3d.ToStringXYZ(CvtTfm.ThirdPointSystemA, ""))
            RegPutValue("MapWorks", GenSec, "TPSB", SupExtPoint3d.ToStringXYZ(CvtTfm.ThirdPointSystemB, ""))

          End If
        Else
          ' Reached when the chosen definition method did not set all three point pairs.
          SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Points Not Set !!!", True)
        End If
      End If
    End If

  End Sub

#End Region

#Region " TrimbleFXL() Command "

  ''' <summary>
  ''' Reads a feature definition XML (.fxl) file and creates its layers, with colors, and its symbol
  ''' blocks, drawn from arc, circle and line features. Everything is added in one transaction, and
  ''' the counts are echoed at the end.
  ''' </summary>
  Public Sub TrimbleFXL()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    Const CmnSec As String = "TrmFxlImp"

    '   Prompt for *.fxl file
    '
    Using FxlFil As New OpenFileDialog
      FxlFil.Filter = "Trimble Feature Definition File (*.fxl)|*.fxl"
      FxlFil.Title = "Select Definition File"
      If (FxlFil.ShowDialog = System.Windows.Forms.DialogResult.OK) Then

        Dim FxlDoc As New XmlDocument()
        FxlDoc.Load(FxlFil.FileName)
        ' Normalize merges adjacent text nodes, so FirstChild.Value below returns the whole text
        ' of an element.
        FxlDoc.Normalize()

        '   Get the document element
        '
        Dim DocEle As XmlElement = FxlDoc.DocumentElement
        Dim NumBlk As Integer = 0
        Dim LayCnt As Integer = 0
        Dim NumKey As Integer = 0

        '   Start a transaction
        '
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

          '   Get a layertable in preperation for adding
          '
          Dim LayTbl As LayerTable = CType(SupExtDatabase.ActDbs.LayerTableId.GetObject(OpenMode.ForWrite), LayerTable)

          '   Parse layers
          '
          Dim LayNdeLst As XmlNodeList = DocEle.GetElementsByTagName("LayerDefinition")
          ' GetElementsByTagName searches the whole document, so layer definitions are found at
          ' any depth.
          For Each LayDefNod As XmlNode In LayNdeLst
            Dim LayNam As String = ""
            Dim LayClr As String = ""
            ' Starts as Continuous. A LineStyleName of Solid leaves it unchanged, and any other
            ' style name replaces it.
            Dim LayLin As String = "Continuous"

            '   Get layer feature items
            '
            For Each LayFeaNod As XmlNode In LayDefNod.ChildNodes
              Select Case LayFeaNod.Name
                Case "Name" : LayNam = LayFeaNod.FirstChild.Value
                Case "Color" : LayClr = LayFeaNod.FirstChild.Value
                Case "LineStyleName"
                  If LayFeaNod.FirstChild.Value <> "Solid" Then
                    LayLin = LayFeaNod.FirstChild.Value
                  End If
              End Select
            Next LayFeaNod

            '   Add the layer
            '
            If (LayTbl.Has(LayNam) = False) Then
              ' A layer is created only when its name is not already in the table. An existing
              ' layer keeps its current color.
              Dim LayIdr As ObjectId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, LayNam, -1)

              '   Set the color
              '
              Dim LayRcd As LayerTableRecord = CType(LayIdr.GetObject(OpenMode.ForWrite), LayerTableRecord)
              If IsValid(LayClr) Then
                ' The color text is prefixed with # and parsed as an HTML color, so "FF0000"
                ' becomes pure red. It is then converted to a drawing color.
                Dim DotNetClr As System.Drawing.Color = ColorTranslator.FromHtml("#" & LayClr)
                LayRcd.Color = SupExtColor.System2Color(DotNetClr)
              End If
            End If

            ' Every layer definition is counted, including those whose layer already existed. The
            ' reported number can therefore exceed the layers actually created.
            LayCnt += 1
          Next LayDefNod

          '   Parse blocks
          '
          Dim BlkNdeLst As XmlNodeList = DocEle.GetElementsByTagName("SymbolDefinition")
          For Each BlkDefNod As XmlNode In BlkNdeLst
            ' Each symbol needs a Name attribute. If it is missing, the lookup throws, and the
            ' Using block disposes the transaction uncommitted, so nothing from the file is kept.
            Dim BlkNam As String = CStr(BlkDefNod.Attributes("Name").Value)
            Dim BlkIdr As ObjectId = SupExtDatabase.BlockAdd(SupExtDatabase.ActDbs, BlkNam)
            Dim BlkRcd As BlockTableRecord = CType(BlkIdr.GetObject(OpenMode.ForWrite), BlockTableRecord)

            '   Parse components
            '
            For Each ComPntNod As XmlNode In BlkDefNod.ChildNodes
              ' Only Component children hold geometry. Other children of a symbol are ignored.
              If ComPntNod.Name = "Component" Then

                '   Parse each component for features
                '
                For Each FeaPntNod As XmlNode In ComPntNod.ChildNodes
                  Select Case FeaPntNod.Name
                    Case "Arc"
                      Dim ArcLoc As Point3d = Nothing
                      Dim ArcRad As Double = 0.0#
                      Dim ArcStrAng As Double = 0.0#
                      Dim ArcEndAng As Double = 0.0#
                      Dim ArcDltAng As Double = 0.0#

                      '   Parse Components of arc
                      '
                      For Each ArcFeaNod As XmlNode In FeaPntNod.ChildNodes
                        Select Case ArcFeaNod.Name
                          Case "Location" : ArcLoc = New Point3d(CType(ArcFeaNod.Attributes("X").Value, Double),
                                                                 CType(ArcFeaNod.Attributes("Y").Value, Double), 0.0#)
                          Case "Radius" : ArcRad = CType(ArcFeaNod.FirstChild.Value, Double)
                          Case "StartAngle" : ArcStrAng = ToDouble(ArcFeaNod.FirstChild.Value)
                          Case "DeltaAngle" : ArcDltAng = ToDouble(ArcFeaNod.FirstChild.Value)
                          Case "EndAngle" : ArcEndAng = ToDouble(ArcFeaNod.FirstChild.Value)
                        End Select
                      Next ArcFeaNod

                      '	Create Arc from start and delta angles
                      '
                      If FuzzEqual(ArcDltAng, 360.0#, 0.0001) Then
                        ' A delta of 360 degrees, within 0.0001, is drawn as a full circle rather
                        ' than an arc.
                        BlkIdr = SupExtBlockRec.AddCircle(BlkRcd, ArcLoc, ArcRad)
                        Dim CirEnt As Circle = CType(BlkIdr.GetObject(OpenMode.ForWrite), Circle)
                      Else
                        ' When no end angle is given but a delta is, the end is start plus delta,
                        ' and the two are then swapped. For example, start 30 and delta 90 give an
                        ' arc from 120 to 30 degrees.
                        If ArcEndAng.Equals(0.0#) And Not ArcDltAng.Equals(0.0#) Then
                          ArcEndAng = ArcStrAng + ArcDltAng
                          SwapWith(ArcEndAng, ArcStrAng)
                        End If
                        ' The angles are read in degrees and converted to radians for the arc.
                        Dim ArcEnt As Arc = SupExtBlockRec.AddArc(BlkRcd, ArcLoc, ArcRad, ToRadians(ArcStrAng), ToRadians(ArcEndAng))
                      End If

                    Case "Line"
                      ' A line's start comes from its first child and its end from its last child.
                      ' Each must carry X and Y attributes.
                      Dim StrNod As XmlNode = FeaPntNod.FirstChild
                      Dim EndNod As XmlNode = FeaPntNod.LastChild

                      '   Parse Line Start & End
                      '
                      Dim StrLoc As Point3d = New Point3d(CType(StrNod.Attributes("X").Value, Double),
                                                          CType(StrNod.Attributes("Y").Value, Double), 0.0#)
                      Dim EndLoc As Point3d = New Point3d(CType(EndNod.Attributes("X").Value, Double),
                                                          CType(EndNod.Attributes("Y").Value, Double), 0.0#)

                      '   Create line
                      '
                      BlkIdr = SupExtBlockRec.AddLine(BlkRcd, StrLoc, EndLoc)
                      Dim LinEnt As Line = CType(BlkIdr.GetObject(OpenMode.ForWrite), Line)

                    Case Else
                  End Select
                Next FeaPntNod
              End If
            Next ComPntNod
            ' Every symbol definition processed is counted as one block.
            NumBlk += 1
          Next BlkDefNod

          ' One commit keeps all layers and blocks from the file together.
          Trans.Commit()
        End Using

        '   Report results
        '
        SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("DS> Imported {0} Layers, {1} Blocks, {2} Keys", LayCnt, NumBlk, NumKey), True)
      End If
    End Using
  End Sub

#End Region

#Region " UnitConvert Sub() "

  ''' <summary>
  ''' Converts a typed value from an alternate unit into drawing units. The result is sent to the
  ''' command line as input, so it can answer a prompt of a running command.
  ''' </summary>
  Public Sub UnitConvert()

    Dim UniCod As Integer = Project.SystemDetails("").UniVal

    '   Prompt for new units
    '
    Dim PrOpts As New PromptIntegerOptions("DS> Alternate Units:")
    ' The last alternate unit is remembered in the registry. The first run defaults to the
    ' drawing's own unit code, which gives a factor of 1.
    PrOpts.DefaultValue = CInt(RegGetValue("MapWorks", "AppGenSet", "AltUni", UniCod))
    Dim PRes As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(PrOpts)

    If (PRes.Status = PromptStatus.OK) Then
      RegPutValue("MapWorks", "AppGenSet", "AltUni", PRes.Value)

      '   Get scale factor and display it
      '
      Dim ScaFct As Double = SupExtUnits.UnitScale(PRes.Value, UniCod)
      ' The factor runs from the alternate unit to the drawing unit, because the alternate code is
      ' passed first.
      SupExtEditor.EchoString(SupExtEditor.ActEdt, ">>DS> Resulting Scale Factor: " & ScaFct.ToString, True)

      Dim CnvOpt As New PromptDoubleOptions(vbCrLf & "DS> Convert Value:")
      Dim CnvStr As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(CnvOpt)

      '   Write to editor
      '
      If (CnvStr.Status = PromptStatus.OK) Then
        ' For example, a factor of 2.5 and a typed value of 4 send 10.
        Dim CnvVal As Double = CnvStr.Value * ScaFct
        ' The invariant culture always writes a period as the decimal mark. The trailing carriage
        ' return acts as Enter when the text is sent.
        Dim StrOut As String = CnvVal.ToString(System.Globalization.CultureInfo.InvariantCulture) & vbCr
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, StrOut, False, True, True)
      End If
    End If


  End Sub

#End Region

#Region " ViewFrameViews() Command "

  ''' <summary>
  ''' Runs a keyword loop for moving between named views in a sorted order, restoring the current
  ''' view, and creating or updating views from selected view frame objects. It can also align the
  ''' UCS with each restored view, and reset the view and UCS to world.
  ''' </summary>
  Public Sub ViewFrameViews()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    Dim DonFlg As Boolean
    Const CmnSec = "GenFrmVue"
    ' When this flag is set, each restored view is followed by aligning the UCS to the view. It is
    ' stored in the registry and toggled by the Ucs keyword.
    Dim UprUcs As Boolean = CType(RegGetValue("MapWorks", CmnSec, "SetUcs", False), Boolean)

    DonFlg = False
    ' The menu repeats until eXit or Cancel. Pressing Enter returns None, which matches neither
    ' branch, so the menu is simply shown again.
    Do Until DonFlg
      SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("DS> Current:{0}, Ucs:{1}", CurVueNam, UprUcs.ToString), True)
      Dim KeyOpt As New PromptKeywordOptions(vbCrLf & "DS> Options: ")
      KeyOpt.Keywords.Add("Previous")
      KeyOpt.Keywords.Add("Next")
      KeyOpt.Keywords.Add("Restore")
      KeyOpt.Keywords.Add("Set")
      KeyOpt.Keywords.Add("Ucs")
      KeyOpt.Keywords.Add("World")
      KeyOpt.Keywords.Add("eXit")
      KeyOpt.AllowNone = True
      ' The last keyword chosen becomes the default, so repeated Enter-driven use is smooth.
      KeyOpt.Keywords.Default = CType(RegGetValue("MapWorks", CmnSec, "PriOpt", "Set"), String)
      Dim KeyRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(KeyOpt)

      If (KeyRes.Status = PromptStatus.OK) Then
        RegPutValue("MapWorks", CmnSec, "PriOpt", KeyRes.StringResult)

        '   Parse string result
        '
        Select Case KeyRes.StringResult
          Case "Previous"
            If IsValid(CurVueNam) Then
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Moving From [" & CurVueNam & "].", True)

              Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                ' The view names are read and sorted on every step, so views added since the last
                ' step are included in the order.
                Dim VueLst As List(Of String) = SupExtDatabase.ViewList(SupExtDatabase.ActDbs)

                SortNumericAlpha(VueLst)
                If VueLst.Contains(CurVueNam) Then
                  Dim CurIdx As Integer = VueLst.IndexOf(CurVueNam)
                  ' Stepping back from the first view wraps to the last. With three views, index 0
                  ' moves to index 2.
                  If (CurIdx = 0) Then
                    CurVueNam = VueLst.Item(VueLst.Count - 1)
                  Else
                    CurVueNam = VueLst.Item(CurIdx - 1)
                  End If

                  '   Restore the view
                  '
                  Dim VueTbl As ViewTable = CType(SupExtDatabase.ActDbs.ViewTableId.GetObject(OpenMode.ForRead), ViewTable)
                  ' The neighbouring name is checked against the view table before it is restored.
                  If VueTbl.Has(CurVueNam) Then
                    Dim TwmVue As ViewTableRecord = CType(VueTbl.Item(CurVueNam).GetObject(OpenMode.ForRead), ViewTableRecord)
                    SupExtEditor.ActEdt.SetCurrentView(TwmVue)
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> View [" & CurVueNam & "] Restored.", True)
                  End If
                End If
                Trans.Commit()
              End Using

              If UprUcs Then
                ' Command echo is turned off while the UCS View command runs and then set back to
                ' 1.
                Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("CMDECHO", 0)
                Using StrArg As New ResultBuffer
                  ' The underscores force the English command and option names, and the empty
                  ' string ends the command.
                  StrArg.Add(New TypedValue(CInt(LispDataType.Text), "_UCS"))
                  StrArg.Add(New TypedValue(CInt(LispDataType.Text), "_V"))
                  StrArg.Add(New TypedValue(CInt(LispDataType.Text), ""))
                  SupExtEditor.RunCommand(StrArg)
                End Using
                Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("CMDECHO", 1)
              End If

            End If

          Case "Next"
            If IsValid(CurVueNam) Then
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Moving From [" & CurVueNam & "].", True)
              Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                Dim VueLst As List(Of String) = SupExtDatabase.ViewList(SupExtDatabase.ActDbs)

                SortNumericAlpha(VueLst)
                If VueLst.Contains(CurVueNam) Then
                  Dim CurIdx As Integer = VueLst.IndexOf(CurVueNam)
                  ' Stepping forward from the last view wraps to the first.
                  If (CurIdx = VueLst.Count - 1) Then
                    CurVueNam = VueLst.Item(0)
                  Else
                    CurVueNam = VueLst.Item(CurIdx + 1)
                  End If

                  '   Restore the view
                  '
                  Dim VueTbl As ViewTable = CType(SupExtDatabase.ActDbs.ViewTableId.GetObject(OpenMode.ForRead), ViewTable)
                  If VueTbl.Has(CurVueNam) Then
                    Dim TwmVue As ViewTableRecord = CType(VueTbl.Item(CurVueNam).GetObject(OpenMode.ForRead), ViewTableRecord)
                    SupExtEditor.ActEdt.SetCurrentView(TwmVue)
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> View [" & CurVueNam & "] Restored.", True)
                  End If
                End If
                Trans.Commit()
              End Using

              If UprUcs Then
                Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("CMDECHO", 0)
                Using StrArg As New ResultBuffer
                  StrArg.Add(New TypedValue(CInt(LispDataType.Text), "_UCS"))
                  StrArg.Add(New TypedValue(CInt(LispDataType.Text), "_V"))
                  StrArg.Add(New TypedValue(CInt(LispDataType.Text), ""))
                  SupExtEditor.RunCommand(StrArg)
                End Using
                Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("CMDECHO", 1)
              End If

            End If

          Case "Restore"
            ' A view frame must be picked, but the view restored is the one named by CurVueNam.
            Dim EntOpt As New PromptEntityOptions(vbLf & "DS> Select ViewFrame: ")
            EntOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
            Dim EntRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(EntOpt)
            If (EntRes.Status = PromptStatus.OK) Then
              Using Trans As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                Dim VueTbl As ViewTable = CType(SupExtDatabase.ActDbs.ViewTableId.GetObject(OpenMode.ForRead), ViewTable)
                If VueTbl.Has(CurVueNam) Then
                  Dim TwmVue As ViewTableRecord = CType(VueTbl.Item(CurVueNam).GetObject(OpenMode.ForRead), ViewTableRecord)
                  SupExtEditor.ActEdt.SetCurrentView(TwmVue)
                  SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> View [" & CurVueNam & "] Restored.", True)
                Else
                  SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> View [" & CurVueNam & "] Not Found !!!", True)
                End If
                Trans.Commit()
              End Using

              If UprUcs Then
                Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("CMDECHO", 0)
                Using StrArg As New ResultBuffer
                  StrArg.Add(New TypedValue(CInt(LispDataType.Text), "_UCS"))
                  StrArg.Add(New TypedValue(CInt(LispDataType.Text), "_V"))
                  StrArg.Add(New TypedValue(CInt(LispDataType.Text), ""))
                  SupExtEditor.RunCommand(StrArg)
                End Using
                Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("CMDECHO", 1)
              End If

            End If

          Case "Set"

            '   Prompt for SelSet
            '
            Dim SelTyp As New List(Of TypedValue)
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select ViewFrame Objects", True)
            ' The selection is filtered by entity type name, so only view frame objects can be
            ' picked.
            SelTyp.Add(New TypedValue(DxfCode.Start, "AECC_VIEWFRAME"))
            Dim SelFil As New SelectionFilter(SelTyp.ToArray)
            Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFil)
            If (SelRes.Status = PromptStatus.OK) Then
              Dim NumVue As Integer = 0
              Using Trans As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                Dim VueTbl As ViewTable = CType(SupExtDatabase.ActDbs.ViewTableId.GetObject(OpenMode.ForRead), ViewTable)

                For Each ObjIdc As ObjectId In SelRes.Value.GetObjectIds()
                  Dim ObjEnt As Entity = CType(ObjIdc.GetObject(OpenMode.ForWrite), Entity)

                  '   Get corners of entity
                  '
                  Dim VueRec As ViewTableRecord
                  Dim CorLst As New List(Of Point3d)
                  Dim NewNam As String = ""
                  Dim NewIdr As ObjectId = ObjectId.Null

                  ' A view whose name is already in the table is reopened for write and updated.
                  ' Otherwise a new record is added, after upgrading the table, which was opened
                  ' for read.
                  If VueTbl.Has(NewNam) Then
                    VueRec = CType(VueTbl.Item(NewNam).GetObject(OpenMode.ForWrite), ViewTableRecord)
                  Else
                    VueRec = New ViewTableRecord
                    VueRec.Name = NewNam
                    VueTbl.UpgradeOpen()
                    VueTbl.Add(VueRec)
                    Trans.AddNewlyCreatedDBObject(VueRec, True)
                  End If

                  '   Set database & update view
                  '
                  SupExtViews.SetByRectangle(VueRec, CorLst)

                  '   Display view status
                  '
                  SupExtEditor.SetStatus(SupExtEditor.ActEdt, "DS> View [" & NewNam & "] Set")
                  ' Every selected object counts as one view created or updated.
                  NumVue += 1
                Next ObjIdc
                Trans.Commit()
              End Using

              ' The per-view status text is cleared before the total is echoed.
              SupExtEditor.SetStatus(SupExtEditor.ActEdt, "")
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & NumVue & ") Views Created/Updated.", True)
            End If

          Case "Ucs"
            ' The flipped setting is stored at once, so it carries over to later runs.
            UprUcs = Not UprUcs
            RegPutValue("MapWorks", CmnSec, "SetUcs", UprUcs)

          Case "World"
            Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
              Dim CurVue As ViewTableRecord = SupExtEditor.ActEdt.GetCurrentView()
              ' The twist is cleared and the view's UCS set to world, then the view is applied,
              ' before the new UCS is derived from it.
              CurVue.ViewTwist = 0.0#
              CurVue.SetUcsToWorld()
              SupExtEditor.ActEdt.SetCurrentView(CurVue)

              Dim VwDir As Vector3d = CurVue.ViewDirection
              ' The right vector is any vector perpendicular to the view direction, and up is
              ' right crossed with the reversed direction. This builds a frame whose Z axis points
              ' toward the viewer.
              Dim VwRit As Vector3d = VwDir.GetPerpendicularVector
              Dim VwUp As Vector3d = VwRit.CrossProduct(VwDir.Negate)
              ' The new UCS has its origin at the view target and its axes along right, up and
              ' toward-viewer.
              Dim MtxNew As Matrix3d = Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis,
                                                                    CurVue.Target, VwRit, VwUp, VwDir.Negate)
              SupExtEditor.ActEdt.CurrentUserCoordinateSystem = MtxNew

              Trans.Commit()
            End Using
            ' The snap angle is reset to 0 and the drawing is zoomed to its extents after the
            ' world reset.
            Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("SNAPANG", 0.0#)
            SupExtEditor.ZoomExtents(SupExtEditor.ActEdt)

          Case "eXit"
            ' eXit ends the loop. Cancel below ends it the same way.
            DonFlg = True
        End Select

      ElseIf (KeyRes.Status = PromptStatus.Cancel) Then
        DonFlg = True
      End If
    Loop

  End Sub

#End Region

End Module
