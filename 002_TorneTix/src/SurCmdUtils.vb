' Provides AutoCAD commands for terrain surfaces, 3D faces, contours and section conversion. Each
' public Sub runs start to finish on its own. Commands prompt through the shared ActEdt editor and
' change the shared ActDbs database inside a transaction they start and commit. Surface work
' begins with EditorSelect, whose SurfaceInfo.ValRes gates the rest; the data is then reached
' through TinSurface, GridSurface or the Surfaces helper. Option choices are read from registry
' values under "MapWorks" as prompt defaults and written back once accepted. Several commands
' change system variables for their prompts and restore the saved values afterwards.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.ComponentModel
Imports System.Text
Imports System.Windows.Forms
Imports System.IO
Public Module SurCmdUtils

  ''' <summary>
  ''' Measures the separation between two TIN surfaces. From a point on each primary triangle it
  ''' follows that triangle's normal to the secondary surface, draws the offset with
  ''' SupExtEditor.DrawLine in color 1, and reports the average, minimum and maximum of the offsets
  ''' found. At most one offset is recorded per primary triangle.
  ''' </summary>
  Public Sub AverageOffset()
    SetCommandHelp(ActEdt, "")
    Dim CurCmd As String = "SurAvgOfs"
    Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
      EchoString(ActEdt, "DS> Select Primary Surface ...", True)
      Dim Surf1 As SurfaceInfo = EditorSelect()
      If Surf1.ValRes Then
        EchoString(ActEdt, "DS> Select Secondary Surface ...", True)
        Dim Surf2 As SurfaceInfo = EditorSelect()
        If Surf2.ValRes Then
          ' Surface names are converted to keys because TinSurface is constructed from the key,
          ' not the display name.
          Dim Tin1Key As String = Surfaces.KeyName(Surf1.SurNam)
          Dim Tin2Key As String = Surfaces.KeyName(Surf2.SurNam)

          Dim Tin1 As New TinSurface(Tin1Key)
          Dim Tin2 As New TinSurface(Tin2Key)

          If Tin1 IsNot Nothing AndAlso Tin2 IsNot Nothing Then
            Dim StaTim As Date = Now
            Dim AvgOfs As New List(Of Double)

            ' The message is echoed without a line end and DoEvents runs so it shows while both
            ' triangle lists load. The same text is then echoed again with the elapsed seconds.
            EchoString(ActEdt, "DS> Obtaining Triangles ... ", False)
            DotNetSupp.GenSystem.DoEvents()
            Dim Trgs1 As List(Of Triangle) = Tin1.GetTrianglesBasic
            Dim Trgs2 As List(Of Triangle) = Tin2.GetTrianglesBasic
            EchoString(ActEdt, "DS> Obtaining Triangles ... " & (Now.Subtract(StaTim)).TotalSeconds.ToString("0.0000 Seconds"), True)
            DotNetSupp.GenSystem.DoEvents()
            ' Pnt11 plus the triangle normal gives a second point on the normal line, and
            ' Tin2.Intersection returns where that line meets the secondary surface. The hit is
            ' then intersected again with the one secondary triangle found at Pnt11, and only a
            ' valid result is drawn and measured.
            For Each Trg1 As Triangle In Trgs1
              Dim Pnt11 As Point3d = Trg1(-1)
              Dim Pnt12 As Point3d = Pnt11.Add(Trg1.Normal)
              Dim Pnt13 As Point3d = Tin2.Intersection(Pnt11, Pnt12)
              ' FindTriangleAt returns -1 when no secondary triangle contains Pnt11. Primary
              ' triangles lying outside the secondary surface therefore contribute nothing.
              Dim IdxTrg2% = TriangleList.FindTriangleAt(Trgs2, Pnt11)
              If IdxTrg2 > -1 Then
                Dim Trg2 As Triangle = Trgs2.Item(IdxTrg2)
                Dim Pnt21 As Point3d = Trg2.Intersect(Pnt11, Pnt13)
                If SupExtPoint3d.IsValid(Pnt21) Then
                  SupExtEditor.DrawLine(ActEdt, Pnt11, Pnt21, 1)
                  AvgOfs.Add(SupExtMath.Distance(Pnt11, Pnt21, True))
                End If
              End If
            Next
            ' Statistics print only when at least one offset exists, so the Average, Minimum and
            ' Maximum helpers never receive an empty list.
            If AvgOfs.Count > 0 Then
              EchoString(ActEdt, "Average: " & DotNetSupp.GenDouble.Average(AvgOfs).ToString("0.000"), True)
              EchoString(ActEdt, "Minimum: " & DotNetSupp.GenDouble.Minimum(AvgOfs).ToString("0.000"), True)
              EchoString(ActEdt, "Maximum: " & DotNetSupp.GenDouble.Maximum(AvgOfs).ToString("0.000"), True)
            End If
            Tin1 = Nothing
            Tin2 = Nothing
          End If
        End If
      End If
      ' Commit sits outside every branch, so the transaction is committed even when a surface
      ' selection is cancelled.
      ActTrn.Commit()
    End Using
  End Sub
  ''' <summary>
  ''' Outlines a TIN surface in plan by unioning all of its triangles with the Clipper library. Each
  ''' resulting path is added to model space as a closed lightweight polyline. Every path the union
  ''' returns goes through the same area check before it is appended.
  ''' </summary>
  Public Sub DrawBoundary()

    Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
      Dim ActBlt As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)

      EchoString(ActEdt, "DS> Select Surface ...", True)
      Dim SurInf As SurfaceInfo = EditorSelect()
      ' Returning here disposes the transaction without a commit. Nothing has been created yet, so
      ' the drawing is unchanged.
      If SurInf.ValRes = False Then Return
      Dim tin As New TinSurface(SurInf.KeyNam)

      ' Clipper works on 64-bit integers, so coordinates are scaled by 10000 and rounded by CLng,
      ' keeping four decimal places. Example: X = 1234.56789 becomes 12345678.9, rounds to
      ' 12345679, and comes back as 1234.5679 after division by Cfact.
      Dim Cfact As Double = 10000
      Dim tris As List(Of Triangle) = tin.GetTrianglesBasic()
      Dim c As New ClipperLib.Clipper(0)
      For Each tri As Triangle In tris
        Dim sub1 As New List(Of ClipperLib.IntPoint)()
        sub1.Add(New ClipperLib.IntPoint(CLng(tri.PointA.X * Cfact), CLng(tri.PointA.Y * Cfact)))
        sub1.Add(New ClipperLib.IntPoint(CLng(tri.PointB.X * Cfact), CLng(tri.PointB.Y * Cfact)))
        sub1.Add(New ClipperLib.IntPoint(CLng(tri.PointC.X * Cfact), CLng(tri.PointC.Y * Cfact)))
        ' Every triangle is added as a closed subject path. No clip paths are added, so the union
        ' merges the subjects only with each other.
        c.AddPath(sub1, ClipperLib.PolyType.ptSubject, True)
      Next

      Dim solution As New List(Of List(Of ClipperLib.IntPoint))()
      ' Under the even-odd fill rule, an area covered by an even number of paths counts as
      ' outside. The result therefore depends on triangles meeting along edges rather than
      ' overlapping. If Execute fails or returns no paths, nothing is added.
      If c.Execute(ClipperLib.ClipType.ctUnion, solution, ClipperLib.PolyFillType.pftEvenOdd) AndAlso solution.Count > 0 Then
        For Each l As List(Of ClipperLib.IntPoint) In solution
          Dim points As New List(Of Point3d)()
          Dim plItem As New Polyline()
          For k As Integer = 0 To l.Count - 1
            ' Dividing by Cfact restores drawing units. Zero bulge and zero widths give straight,
            ' thin segments. No Z is carried, so the outline lies at the polyline's default
            ' elevation.
            plItem.AddVertexAt(k, New Point2d(l(k).X / Cfact, l(k).Y / Cfact), 0.0, 0.0, 0.0)
          Next
          plItem.Closed = True
          ' A polyline that is not appended is disposed here, because the transaction manages only
          ' objects passed to AddNewlyCreatedDBObject.
          If plItem.Area >= 0 Then
            plItem.SetDatabaseDefaults()
            ActBlt.AppendEntity(plItem)
            ActTrn.AddNewlyCreatedDBObject(plItem, True)
          Else
            plItem.Dispose()
          End If
        Next
      End If
      c = Nothing
      tin = Nothing
      ActTrn.Commit()

    End Using
  End Sub
  ''' <summary>
  ''' Places contour labels through ConLabGenerate in one of three keyword modes, with the choice
  ''' remembered in the registry. Ends labels the ends of selected linear objects, Individual labels
  ''' picked points, and Multiple labels where a fence line crosses linear objects. Each call
  ''' supplies a point, an angle and a third argument, which in Ends mode is 6 at a start, 4 at an
  ''' end and 5 otherwise.
  ''' </summary>
  Public Sub ContourLabels()
    SetCommandHelp(ActEdt, "")
    Dim CmdKey As String = "SurConLab"
    Dim LstPmt As New PromptKeywordOptions(vbLf & "DS> Option ")
    LstPmt.Keywords.Add("Ends")
    LstPmt.Keywords.Add("Individual")
    LstPmt.Keywords.Add("Multiple")
    LstPmt.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("MapWorks", CmdKey, "LstOpt", "Multiple")
    Dim GetLst As PromptResult = ActEdt.GetKeywords(LstPmt)
    Select Case GetLst.Status
      Case PromptStatus.OK
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", CmdKey, "LstOpt", GetLst.StringResult)
        ' Field display is switched off only when MapDefault.DisFldOff is set and FIELDDISPLAY is
        ' currently 1. The command does not switch it back on.
        If MapDefault.DisFldOff = True AndAlso CInt(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("FIELDDISPLAY")) = 1 Then
          Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("FIELDDISPLAY", 0) 'turn off display of fields
        End If
        Select Case GetLst.StringResult
          Case "Ends"
            Dim FilAry As New List(Of TypedValue)
            FilAry.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
            Dim Filter As New SelectionFilter(FilAry.ToArray)
            Dim SSet As PromptSelectionResult = ActEdt.GetSelection(Filter)
            ' Exit Select leaves the inner Select Case, so the command ends without starting a
            ' transaction.
            If SSet.Status <> PromptStatus.OK Then Exit Select
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
              For Each ObjId As ObjectId In SSet.Value.GetObjectIds
                Dim CurEnt As Entity = ObjId.GetObject(OpenMode.ForRead)
                Dim Nodes As List(Of Point3d) = SupExtEntity.Points(CurEnt, 0)
                ' Objects with fewer than two nodes are skipped, since no direction can be taken
                ' from a single point.
                If Nodes.Count >= 2 Then
                  ' An object is open when its last and first nodes differ by more than 1e-8. If
                  ' the gap exceeds five times TEXTSIZE, each end gets its own label aligned with
                  ' its end segment. Otherwise one label goes halfway across the gap, aligned from
                  ' the last node to the first. Example: TEXTSIZE 2.5 sets the threshold at 12.5,
                  ' so ends 20 apart get two labels and ends 8 apart get one.
                  If SupExtMath.PntEqual(Nodes(Nodes.Count - 1), Nodes(0), True, 0.00000001) = False Then
                    If SupExtMath.Distance(Nodes(Nodes.Count - 1), Nodes(0), False) > ActDbs.Textsize * 5 Then
                      Dim Idx1 As Integer = 0
                      ConLabGenerate(Nodes(Idx1), SupExtMath.AngleMath(Nodes(Idx1), Nodes(Idx1 + 1)), 6)
                      Idx1 = Nodes.Count - 1
                      ConLabGenerate(Nodes(Idx1), SupExtMath.AngleMath(Nodes(Idx1 - 1), Nodes(Idx1)), 4)
                    Else
                      Dim HalfPt As Point3d = SupExtPoint3d.HalfWayTo(Nodes(Nodes.Count - 1), Nodes(0))
                      ConLabGenerate(HalfPt, SupExtMath.AngleMath(Nodes(Nodes.Count - 1), Nodes(0)), 5)
                    End If
                  Else
                    ' A closed object needs more than three nodes. Its label sits on node 0,
                    ' aligned from node 1 to node Count-2; these two nodes lie on either side of
                    ' node 0 when the last node repeats the first.
                    If Nodes.Count > 3 Then
                      ConLabGenerate(Nodes(0), SupExtMath.AngleMath(Nodes(1), Nodes(Nodes.Count - 2)), 5)
                    End If
                  End If
                End If
              Next
              ActTrn.Commit()
            End Using
          Case "Individual"
            ' OSMODE 513 combines the Endpoint (1) and Nearest (512) object snap bits. The
            ' previous value is saved here and restored after the loop.
            Dim OSMode As Integer = Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("OSMODE")
            EchoString(ActEdt, "DS> Osnap set to Nearest, EndPoint ...", True)
            Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("OSMODE", 513)
            ' Each label is committed in its own transaction, so labels placed before Enter or Esc
            ' stay in the drawing. Any status other than OK on either prompt ends the loop.
            Do
              Dim MidPnt As New PromptPointOptions(vbCrLf & "DS> Middle Point:") With {.AllowNone = True}
              Dim GetPtO As PromptPointResult = ActEdt.GetPoint(MidPnt)
              If GetPtO.Status <> PromptStatus.OK Then Exit Do
              Dim AlnPnt As New PromptPointOptions(vbCrLf & "DS> Alignment Point:") With {.AllowNone = True, .UseBasePoint = True, .BasePoint = GetPtO.Value}
              Dim GetPtA As PromptPointResult = ActEdt.GetPoint(AlnPnt)
              If GetPtA.Status <> PromptStatus.OK Then Exit Do
              Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
                ConLabGenerate(GetPtO.Value, SupExtMath.AngleMath(GetPtO.Value, GetPtA.Value), 5)
                ActTrn.Commit()
              End Using
            Loop
            Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("OSMODE", OSMode)
          Case "Multiple"
            Dim GetPt1 As PromptPointResult = ActEdt.GetPoint(New PromptPointOptions(vbCrLf & "DS> Beginning Point:"))
            If GetPt1.Status <> PromptStatus.OK Then Exit Select
            Dim GetPt2 As PromptPointResult = ActEdt.GetPoint(New PromptPointOptions(vbCrLf & "DS> Ending Point:") With {.UseBasePoint = True, .BasePoint = GetPt1.Value})
            If GetPt2.Status <> PromptStatus.OK Then Exit Select
            ' An interval of 0 labels every crossing. Only Cancel aborts; the value is written to
            ' the registry before labelling starts.
            Dim GetInt As PromptDoubleResult = ActEdt.GetDouble(New PromptDoubleOptions(vbCrLf & "DS> Interval (0=All):") With {.AllowNone = True, .DefaultValue = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "SurConLab", "UseInt", 10.0)})
            If GetInt.Status = PromptStatus.Cancel Then Exit Select
            DotNetSupp.GenRegistry.RegPutValue("MapWorks", "SurConLab", "UseInt", GetInt.Value)
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
              Dim KCont As Double = 0.0#
              Dim NodLst As New Dictionary(Of Point3d, ObjectId)
              Dim RetVal As Boolean
              ' FencePoints returns each point where the fence crosses one of the listed object
              ' types, keyed by that point, with the crossed object's id as the value.
              NodLst = SupExtEditor.FencePoints(ActEdt, GetPt1.Value, GetPt2.Value, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE")
              For Each KPair As KeyValuePair(Of Point3d, ObjectId) In NodLst
                RetVal = True
                ' With a positive interval, a crossing is labelled only when Mod returns exactly
                ' 0. Example: interval 10 keeps Z = 120 (remainder 0) and skips Z = 125 (remainder
                ' 5).
                If GetInt.Value > 0.0# Then
                  KCont = KPair.Key.Z Mod GetInt.Value
                  RetVal = IIf(KCont <> 0, False, True)
                End If
                ' Adding π/2 radians to the fence direction turns every label perpendicular to the
                ' fence.
                If RetVal Then ConLabGenerate(KPair.Key, SupExtMath.AngleMath(GetPt1.Value, GetPt2.Value) + Math.PI / 2, 5)
              Next
              ActTrn.Commit()
            End Using
        End Select
    End Select
  End Sub
  ''' <summary>
  ''' Exports the vertices of the selected objects to a point file whose format follows the
  ''' extension chosen in the save dialog. The formats are comma separated, space separated, or
  ''' binary MPB with a header. Points from all objects are pooled and passed through PurgeDups and
  ''' PurgeZero before writing, and the final count is echoed.
  ''' </summary>
  Public Sub ExportPts()
    SetCommandHelp(ActEdt, "")
    EchoString(ActEdt, "DS> Select Surface Objects ...", True)
    Dim SSet As PromptSelectionResult = ActEdt.GetSelection()
    If SSet.Status <> PromptStatus.OK Then Return
    Using DlgSav As New SaveFileDialog
      DlgSav.Filter = "All Supported Formats|*.csv;*.txt;*.mpb|Comma Separated X,Y,Z File (*.csv)|*.csv" & _
          "|Mass Points Binary (*.mpb)|*.mpb|Space Separated X Y Z File (*.txt)|*.txt"
      DlgSav.Title = "Specify Output File"
      ' The dialog starts at the drawing's full path with the extension changed to .csv.
      DlgSav.FileName = IO.Path.ChangeExtension(SupExtEditor.DwgFull(ActEdt), ".csv")
      If DlgSav.ShowDialog = Windows.Forms.DialogResult.OK Then
        Dim OutFil As String = DlgSav.FileName
        Dim Locs As New List(Of Point3d)
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
          Dim CurEnt As Entity
          For Each ObjId As ObjectId In SSet.Value.GetObjectIds
            CurEnt = ObjId.GetObject(OpenMode.ForRead)
            Locs.AddRange(SupExtEntity.Points(CurEnt, -1))
          Next
          ActTrn.Commit()
        End Using
        ' Purging happens before the extents and count are taken, so the MPB header describes
        ' exactly the records that follow.
        SupExtPoint3d.PurgeDups(Locs, False)
        SupExtPoint3d.PurgeZero(Locs)

        ' Extensions are compared in upper case, so .mpb and .MPB both select the binary writer.
        ' An extension other than the three writes no file, though the count is still echoed.
        If IO.Path.GetExtension(OutFil.ToUpper) = ".MPB" Then
          Dim DwgCod As Integer = Project.DwgCodeGet()
          Dim ItmCnt As Integer = Locs.Count
          Dim RecExt As Extents3d = SupExtPoint3d.Extents(Locs)
          ' MPB layout, little-endian: the five ASCII bytes of "MPB01" with no length prefix,
          ' because writing a byte array writes raw bytes. Then come an Int32 drawing code, an
          ' Int32 point count, six Doubles for minimum then maximum X, Y, Z, and three Doubles per
          ' point. Example: 100 points give 5 + 4 + 4 + 48 + 100 × 24 = 2461 bytes.
          Using ExpStr As BinaryWriter = New BinaryWriter(File.Open(OutFil, FileMode.Create), System.Text.Encoding.ASCII)
            ExpStr.Write(System.Text.Encoding.ASCII.GetBytes("MPB01"))
            ExpStr.Write(DwgCod)
            ExpStr.Write(ItmCnt)
            ExpStr.Write(RecExt.MinPoint.X)
            ExpStr.Write(RecExt.MinPoint.Y)
            ExpStr.Write(RecExt.MinPoint.Z)
            ExpStr.Write(RecExt.MaxPoint.X)
            ExpStr.Write(RecExt.MaxPoint.Y)
            ExpStr.Write(RecExt.MaxPoint.Z)
            For Each Locus As Point3d In Locs
              ExpStr.Write(Locus.X)
              ExpStr.Write(Locus.Y)
              ExpStr.Write(Locus.Z)
            Next
            ExpStr.Close()
          End Using
        ElseIf IO.Path.GetExtension(OutFil.ToUpper) = ".CSV" Then
          Using ExpStr As New StreamWriter(OutFil, False, System.Text.Encoding.ASCII)
            For Each Locus As Point3d In Locs
              ' Each point is one line. The Double values use default ToString formatting for the
              ' current culture.
              ExpStr.WriteLine("{0},{1},{2}", Locus.X, Locus.Y, Locus.Z)
            Next
            ExpStr.Close()
          End Using
        ElseIf IO.Path.GetExtension(OutFil.ToUpper) = ".TXT" Then
          Using ExpStr As New StreamWriter(OutFil, False, System.Text.Encoding.ASCII)
            For Each Locus As Point3d In Locs
              ExpStr.WriteLine("{0} {1} {2}", Locus.X, Locus.Y, Locus.Z)
            Next
            ExpStr.Close()
          End Using
        End If
        EchoString(ActEdt, "DS> Total of (" & Locs.Count.ToString & ") Points Extracted", True)
      End If
    End Using
  End Sub
  ''' <summary>
  ''' Runs one of several 3D face operations chosen by a keyword that is remembered in the registry.
  ''' Objects are selected after the keyword: LINE for Restore, 3DFACE for every other option. The
  ''' chosen branch then runs inside a single transaction that is committed at the end.
  ''' </summary>
  Public Sub FaceCmds()
    SetCommandHelp(ActEdt, "")
    Const CmdKey As String = "SurFacCmd"
    Dim PrsOpt As New PromptKeywordOptions(vbCrLf & "DS> Option:")
    PrsOpt.Keywords.Add("Boundaries")
    PrsOpt.Keywords.Add("Direction")
    PrsOpt.Keywords.Add("edGes") 'display off/on
    PrsOpt.Keywords.Add("Elevation")
    PrsOpt.Keywords.Add("eXplode")
    PrsOpt.Keywords.Add("Location") 'of face to supplemental survey
    PrsOpt.Keywords.Add("Normals")
    PrsOpt.Keywords.Add("Offsets")
    PrsOpt.Keywords.Add("Point")
    PrsOpt.Keywords.Add("Restore")
    PrsOpt.Keywords.Add("Stats")
    PrsOpt.Keywords.Add("subdiVide")

    PrsOpt.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("MapWorks", CmdKey, "PrcOpt", "Stats")
    Dim GetPrs As PromptResult = ActEdt.GetKeywords(PrsOpt)
    ' OK and Keyword are both accepted as a choice; any other status ends the command before
    ' selection.
    If GetPrs.Status <> PromptStatus.OK And GetPrs.Status <> PromptStatus.Keyword Then Return
    DotNetSupp.GenRegistry.RegPutValue("MapWorks", CmdKey, "PrcOpt", GetPrs.StringResult)

    Dim TypFac() As TypedValue = {New TypedValue(DxfCode.Start, CStr(IIf(GetPrs.StringResult.ToUpper = "RESTORE", "LINE", "3DFACE")))}
    Dim Filter As New SelectionFilter(TypFac)
    Dim SSet As PromptSelectionResult = ActEdt.GetSelection(Filter)
    If SSet.Status <> PromptStatus.OK Then Return
    Dim Faces As New List(Of ObjectId)(SSet.Value.GetObjectIds)

    ' This local ActDbs is the active document's database and hides the shared name within the
    ' method.
    Dim ActDbs As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

    Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
      Dim ActBlt As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForWrite)
      Dim ActBlr As BlockTableRecord = ActTrn.GetObject(ActBlt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
      Dim CurFac As Face

      Select Case GetPrs.StringResult.ToUpper
        Case "BOUNDARIES"
          ' Each face becomes a closed 2D polyline through its unique points, and zero-area ones
          ' are skipped. The regions built from them are united into one, converted back to
          ' polylines and added. The temporary polylines and merged regions never enter the
          ' database and are disposed.
          Dim StaTim As Date = Now
          EchoString(ActEdt, "DS> Dissolving Faces, Forming Polylines ... ", False)
          DotNetSupp.GenSystem.DoEvents()
          Dim PolCol As New DBObjectCollection
          For Each ObjId As ObjectId In Faces
            CurFac = ObjId.GetObject(OpenMode.ForRead)
            Dim NodLst As List(Of Point3d) = SupExtFace.UniquePoints(CurFac)
            Dim PolLin As New Polyline(NodLst.Count)
            For Idx1 As Integer = 0 To NodLst.Count - 1
              PolLin.AddVertexAt(Idx1, SupExtPoint3d.To2D(NodLst(Idx1)), 0, 0, 0)
            Next
            PolLin.Closed = True
            If PolLin.Area > 0 Then PolCol.Add(PolLin)
          Next
          ' CreateFromCurves returns one region per closed curve. RegCol(0) receives every union,
          ' and each other region is disposed once it has been merged in.
          Dim RegCol As DBObjectCollection = Region.CreateFromCurves(PolCol)
          Using PriReg As Region = RegCol(0)
            For Idx1 As Integer = 1 To RegCol.Count - 1
              PriReg.BooleanOperation(BooleanOperationType.BoolUnite, RegCol(Idx1))
              RegCol(Idx1).Dispose()
            Next
            Dim FacCol As DBObjectCollection = SupExtRegion.ToPolylines(PriReg)
            For Each FacItm As DBObject In FacCol
              ActSpc.AppendEntity(FacItm)
              ActTrn.AddNewlyCreatedDBObject(FacItm, True)
            Next
          End Using
          For Each PolItm As DBObject In PolCol
            PolItm.Dispose()
          Next
          EchoString(ActEdt, "DS> Dissolving Faces, Forming Polylines ... " & Now.Subtract(StaTim).TotalSeconds.ToString("0.0000 Seconds"), True)
          DotNetSupp.GenSystem.DoEvents()
        Case "DIRECTION"
          ' Only faces whose winding differs from the requested direction are opened for write and
          ' reversed. Faces already in that direction are left untouched.
          Dim DirOpt As New PromptKeywordOptions(vbCrLf & "DS> Set Direction ")
          DirOpt.Keywords.Add("clockWise")
          DirOpt.Keywords.Add("Counterclockwise")
          DirOpt.Keywords.Default = "Counterclockwise"
          Dim GetDir As PromptResult = ActEdt.GetKeywords(DirOpt)
          If GetDir.Status = PromptStatus.OK Or GetDir.Status = PromptStatus.Keyword Then
            Dim SetClk As Boolean = IIf(GetDir.StringResult = "clockWise", True, False)
            For Each ObjId As ObjectId In Faces
              CurFac = ObjId.GetObject(OpenMode.ForRead)
              If SupExtFace.IsClockwise(CurFac) <> SetClk Then
                CurFac.UpgradeOpen()
                SupExtFace.Reverse(CurFac)
              End If
            Next
          End If
        Case "EDGES"
          Dim EdgOpt As New PromptKeywordOptions(vbCrLf & "DS> SubOption:")
          EdgOpt.Keywords.Add("Display")
          EdgOpt.Keywords.Add("oN")
          EdgOpt.Keywords.Add("Off")
          EdgOpt.Keywords.Default = "Display"
          Dim GetEdg As PromptResult = ActEdt.GetKeywords(EdgOpt)
          If GetEdg.Status = PromptStatus.OK Then
            Select Case GetEdg.StringResult.ToUpper
              ' Display, On and Off act on every 3DFACE in the drawing found by SelectAll, not
              ' only the faces selected earlier. Display draws the four edges as editor vectors in
              ' color 7, which are not database objects.
              Case "DISPLAY"
                EchoString(ActEdt, "DS> Displaying All Faces ... ", False)
                Dim EdgTyp() As TypedValue = {New TypedValue(DxfCode.Start, "3DFACE")}
                Dim EdgFil As New SelectionFilter(EdgTyp)
                Dim EdgSel As PromptSelectionResult = ActEdt.SelectAll(EdgFil)
                If EdgSel.Status = PromptStatus.OK Then
                  For Each ObjId As ObjectId In EdgSel.Value.GetObjectIds
                    Dim FacRec As Face = ActTrn.GetObject(ObjId, OpenMode.ForRead)
                    ActEdt.DrawVector(FacRec.GetVertexAt(0), FacRec.GetVertexAt(1), 7, False)
                    ActEdt.DrawVector(FacRec.GetVertexAt(1), FacRec.GetVertexAt(2), 7, False)
                    ActEdt.DrawVector(FacRec.GetVertexAt(2), FacRec.GetVertexAt(3), 7, False)
                    ActEdt.DrawVector(FacRec.GetVertexAt(3), FacRec.GetVertexAt(0), 7, False)
                  Next
                End If
                EchoString(ActEdt, "DS> Displaying All Faces ... Done.", True)
              Case "ON"
                EchoString(ActEdt, "DS> Turning On All Face Edges ... ", False)
                Dim EdgTyp() As TypedValue = {New TypedValue(DxfCode.Start, "3DFACE")}
                Dim EdgFil As New SelectionFilter(EdgTyp)
                Dim EdgSel As PromptSelectionResult = ActEdt.SelectAll(EdgFil)
                If EdgSel.Status = PromptStatus.OK Then
                  For Each ObjId As ObjectId In EdgSel.Value.GetObjectIds
                    Dim FacRec As Face = ActTrn.GetObject(ObjId, OpenMode.ForWrite)
                    ' All four edge indices are set, including the edge from vertex 3 back to
                    ' vertex 0.
                    For I As Short = 0 To 3
                      FacRec.MakeEdgeVisibleAt(I)
                    Next
                  Next
                End If
                EchoString(ActEdt, "DS> Turning On All Face Edges ... Done.", True)
              Case "OFF"
                EchoString(ActEdt, "DS> Turning Off All Face Edges ... ", False)
                Dim EdgTyp() As TypedValue = {New TypedValue(DxfCode.Start, "3DFACE")}
                Dim EdgFil As New SelectionFilter(EdgTyp)
                Dim EdgSel As PromptSelectionResult = ActEdt.SelectAll(EdgFil)
                If EdgSel.Status = PromptStatus.OK Then
                  For Each ObjId As ObjectId In EdgSel.Value.GetObjectIds
                    Dim FacRec As Face = ActTrn.GetObject(ObjId, OpenMode.ForWrite)
                    For I As Short = 0 To 3
                      FacRec.MakeEdgeInvisibleAt(I)
                    Next
                  Next
                End If
                EchoString(ActEdt, "DS> Turning Off All Face Edges ... Done.", True)
            End Select
          End If
        Case "ELEVATION"
          Dim ElvOpt As New PromptKeywordOptions(vbCrLf & "DS> SubOption:")
          ElvOpt.Keywords.Add("Flatten")
          ElvOpt.Keywords.Add("Elevate")
          ElvOpt.Keywords.Default = "Flatten"
          Dim GetElv As PromptResult = ActEdt.GetKeywords(ElvOpt)
          If GetElv.Status = PromptStatus.OK Then
            Dim MsgStr As String = ""
            ' Flatten passes the entered value to SupExtFace.Flatten as the target elevation.
            ' Elevate moves each face by a vertical vector of the entered size and skips a zero
            ' entry. Example: a vertex at Z 100 with a difference of -2.5 ends at Z 97.5.
            If GetElv.StringResult = "Flatten" Then
              MsgStr = "DS> Flatten Elevation:"
            Else
              MsgStr = "DS> Vertical Difference:"
            End If
            Dim DoubPmt As New PromptDoubleOptions(vbCrLf & MsgStr)
            DoubPmt.DefaultValue = 0
            Dim GetDbl As PromptDoubleResult = ActEdt.GetDouble(DoubPmt)
            If GetDbl.Status = PromptStatus.OK Then
              If GetElv.StringResult = "Flatten" Then
                For Each ObjId As ObjectId In Faces
                  Dim FacInf As Face = ObjId.GetObject(OpenMode.ForWrite)
                  SupExtFace.Flatten(FacInf, GetDbl.Value)
                Next
              ElseIf GetDbl.Value.Equals(0) = False Then
                Dim TraVec As New Vector3d(0, 0, GetDbl.Value)
                For Each ObjId As ObjectId In Faces
                  Dim FacInf As Face = ObjId.GetObject(OpenMode.ForWrite)
                  FacInf.TransformBy(Matrix3d.Displacement(TraVec))
                Next
              End If
            End If
          End If
        Case "EXPLODE"
          Dim SegLst As New List(Of Segment)
          For Each ObjId As ObjectId In Faces
            Dim FacInf As Face = ObjId.GetObject(OpenMode.ForWrite)
            ' Edges run 0-1, 1-2, 2-3 and 3-0, with Idx2 wrapping from 3 back to 0. Edges with
            ' zero Length2D are dropped, such as the collapsed edge between the coincident last
            ' two vertices of a triangular face. Edges shared by neighbouring faces are added only
            ' once.
            For Idx1 As Integer = 0 To 3
              Dim Idx2% = IIf(Idx1 < 3, Idx1 + 1, 0)
              Dim SegItm As New Segment(FacInf.GetVertexAt(Idx1), FacInf.GetVertexAt(Idx2))
              If SegItm.Length2D > 0 Then
                If SegmentList.Contains(SegLst, SegItm.BegPnt, SegItm.EndPnt) = False Then SegLst.Add(SegItm)
              End If
            Next
          Next
          For Each SegInf As Segment In SegLst
            Dim LinItm As New Line(SegInf.BegPnt, SegInf.EndPnt)
            ActSpc.AppendEntity(LinItm)
            ActTrn.AddNewlyCreatedDBObject(LinItm, True)
          Next
          ' The source faces are erased after their edges have been written as lines.
          SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, Faces)
        Case "LOCATION" 'of face to supplemental survey
          ' Repeats until a pick returns a status other than OK. For each pick, the first selected
          ' face whose unique points enclose it supplies the elevation. One survey point is
          ' created with northing Y, easting X and that elevation, and later faces are not
          ' checked.
          Dim Exit1 As Boolean = False
          Do Until Exit1
            Dim PntOpt As New PromptPointOptions(vbLf & "DS> Pick Point:")
            Dim PntGet As PromptPointResult = ActEdt.GetPoint(PntOpt)
            If PntGet.Status <> PromptStatus.OK Then
              Exit1 = True
            Else
              For Each ObjId As ObjectId In Faces
                Dim FacInf As Face = ObjId.GetObject(OpenMode.ForWrite)
                Dim FacLoc As List(Of Point3d) = SupExtFace.UniquePoints(FacInf)
                If SupExtPoint3d.Encloses(FacLoc, PntGet.Value) = True Then
                  Dim FacTin As New Triangle(FacLoc)
                  Dim FacElv As Double = FacTin.ElevationAt(PntGet.Value)
                  ' ElevationAt signals failure with Double.MinValue, so only a real elevation
                  ' produces a point. Points.Add returns fewer items than it was given when
                  ' creation fails.
                  If FacElv > Double.MinValue Then
                    Dim SvyInp As New List(Of SurveyPoint)
                    Dim SvyPnt As New SurveyPoint With {.Point = "<Auto>", .Northing = PntGet.Value.Y, .Easting = PntGet.Value.X, .Elevation = FacElv}
                    SvyInp.Add(SvyPnt)
                    If Points.Add(SvyInp, True, "").Count < SvyInp.Count Then
                      EchoString(ActEdt, "DS> Error Creating Point !!!", True)
                    End If
                  End If
                  FacTin = Nothing
                  Exit For
                End If
              Next
            End If
          Loop
        Case "MERGE"
          ' Pairs triangular faces that share exactly two points, which is one edge. The first
          ' face becomes a quadrilateral that includes the other face's remaining vertex. FacMrg
          ' and FacErs record faces already used, so each face takes part in at most one merge.
          ' Partners are erased at the end, and the kept face gets color 1.
          If Faces.Count > 1 Then
            Dim FacMrg As New List(Of ObjectId)
            Dim FacErs As New List(Of ObjectId)
            For Each ObjId As ObjectId In Faces
              If FacMrg.Contains(ObjId) = False AndAlso FacErs.Contains(ObjId) = False Then
                Dim FacInf As Face = ObjId.GetObject(OpenMode.ForWrite)
                Dim Pnts1 As List(Of Point3d) = SupExtFace.UniquePoints(FacInf)
                If Pnts1.Count = 3 Then
                  For Each ObjId2 As ObjectId In Faces
                    If ObjId2.Equals(ObjId) = False Then
                      If FacMrg.Contains(ObjId2) = False AndAlso FacErs.Contains(ObjId2) = False Then
                        Dim FacMat As Face = ObjId2.GetObject(OpenMode.ForWrite)
                        Dim Pnts2 As List(Of Point3d) = SupExtFace.UniquePoints(FacMat)
                        If Pnts2.Count = 3 Then
                          Dim Pnts3 As List(Of Point3d) = SupExtPoint3d.Contains(Pnts1, Pnts2)
                          If Pnts3.Count = 2 Then
                            Dim Area1 As Double = Math.Abs(SupExtPoint3d.Area(Pnts1)) + Math.Abs(SupExtPoint3d.Area(Pnts2))
                            Pnts2.Remove(Pnts3(0))
                            Pnts2.Remove(Pnts3(1))
                            Dim NewPnts As New List(Of Point3d)
                            ' The extra vertex is tried at positions 1 to 3. A position is
                            ' accepted when the quadrilateral's absolute area matches the combined
                            ' triangle areas within 0.0001, which rejects crossed orderings.
                            ' Example: if Pnts1 is (0,0),(2,0),(0,2) and the remaining point is
                            ' (2,2), the two areas sum to 4. Position 2 gives area 4, a match;
                            ' positions 1 and 3 give bow-ties with area 0.
                            For Idx1 As Integer = 1 To 3
                              NewPnts = New List(Of Point3d)(Pnts1.ToArray)
                              NewPnts.Insert(Idx1, Pnts2(0))
                              Dim Area2 As Double = Math.Abs(SupExtPoint3d.Area(NewPnts))
                              If DotNetSupp.GenDouble.FuzzEqual(Area2, Area1, 0.0001) = True Then
                                SupExtTransform.SetPoints(FacInf.ObjectId, NewPnts, 1)
                                FacInf.ColorIndex = 1
                                FacErs.Add(ObjId)
                                FacMrg.Add(ObjId2)
                              End If
                            Next
                          End If
                        End If
                      End If
                    End If
                  Next
                End If
              End If
            Next
            SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, FacMrg)
          Else
            EchoString(ActEdt, "DS> Merge requires two or more selected faces !!!", True)
          End If
        Case "NORMALS"
          ' For triangular faces only, adds a line from the centroid along the normal multiplied
          ' by the scale. A scale of 2 doubles the line's length, and a negative scale points it
          ' the other way.
          Dim DoubPmt As New PromptDoubleOptions(vbCrLf & "DS> Vector Scale:")
          DoubPmt.DefaultValue = 1
          Dim GetDbl As PromptDoubleResult = ActEdt.GetDouble(DoubPmt)
          If GetDbl.Status = PromptStatus.OK Then
            For Each ObjId As ObjectId In Faces
              Dim FacInf As Face = ObjId.GetObject(OpenMode.ForRead)
              If SupExtFace.IsTriangle(FacInf) Then
                Using LinItm As New Line
                  LinItm.SetDatabaseDefaults()
                  Dim FacNrm As Vector3d = SupExtFace.Normal(FacInf)
                  FacNrm = FacNrm.MultiplyBy(GetDbl.Value)
                  LinItm.StartPoint = SupExtFace.Centroid(FacInf)
                  LinItm.EndPoint = LinItm.StartPoint.Add(FacNrm)
                  ActBlr.AppendEntity(LinItm)
                  ActTrn.AddNewlyCreatedDBObject(LinItm, True)
                End Using
              End If
            Next
          End If
        Case "OFFSETS"
          ' Each triangular face is cloned, and the clone is moved along the original's normal
          ' times the entered distance. The clone goes on the current layer with ByLayer color,
          ' and the original stays. A negative distance moves the copy to the other side.
          Dim DoubPmt As New PromptDoubleOptions(vbCrLf & "DS> Offset Distance:")
          DoubPmt.DefaultValue = 1
          Dim GetDbl As PromptDoubleResult = ActEdt.GetDouble(DoubPmt)
          If GetDbl.Status = PromptStatus.OK Then
            For Each ObjId As ObjectId In Faces
              Dim FacInf As Face = ObjId.GetObject(OpenMode.ForRead)
              If SupExtFace.IsTriangle(FacInf) Then
                Using FacOfs As Face = FacInf.Clone
                  FacOfs.LayerId = SupExtDatabase.ActDbs.Clayer
                  FacOfs.ColorIndex = ColorByLayer
                  Dim FacNrm As Vector3d = SupExtFace.Normal(FacInf)
                  FacNrm = FacNrm.MultiplyBy(GetDbl.Value)
                  FacOfs.TransformBy(Matrix3d.Displacement(FacNrm))
                  ActBlr.AppendEntity(FacOfs)
                  ActTrn.AddNewlyCreatedDBObject(FacOfs, True)
                End Using
              End If
            Next
          End If
        Case "POINT"
          Dim PntOpt As New PromptPointOptions(vbLf & "DS> New Point:")
          Dim PntGet As PromptPointResult = ActEdt.GetPoint(PntOpt)
          If PntGet.Status = PromptStatus.OK Then
            ' Every vertex within the GetRadius distance of the picked point is moved onto it.
            ' Several faces sharing a nearby corner are therefore joined at that point. A radius
            ' of zero or less changes nothing.
            Dim DivDst As Double = SupExtEditor.GetRadius(ActEdt, PntGet.Value)
            If DivDst > 0 Then
              For Each ObjId As ObjectId In Faces
                Dim FacInf As Face = ObjId.GetObject(OpenMode.ForWrite)
                For K As Integer = 0 To 3
                  Dim VertLoc As Point3d = FacInf.GetVertexAt(K)
                  If SupExtMath.Distance(VertLoc, PntGet.Value, False) <= DivDst Then
                    FacInf.SetVertexAt(K, PntGet.Value)
                  End If
                Next
              Next
            End If
          End If
        ' Rebuilds 3D faces from lines. The lines are flattened to Z 0 so regions can form in
        ' plan, and each region with three or four vertices is matched back to the original 3D
        ' endpoints to create a face. The flattened lines are disposed in Finally whether or not
        ' region creation succeeds.
        Case "RESTORE"
          Dim NewCnt As Integer = 0
          Dim SegLst As New List(Of Segment)
          Dim PntLst As New List(Of Point3d)
          For Each ObjId As ObjectId In Faces
            Dim CurLin As Line = ObjId.GetObject(OpenMode.ForRead)
            ' PntLst collects the line endpoints that region vertices are later matched against to
            ' recover their Z.
            SupExtPoint3d.CheckAdd(PntLst, CurLin.StartPoint)
            SupExtPoint3d.CheckAdd(PntLst, CurLin.EndPoint)
            Dim SegItm As New Segment(CurLin.StartPoint, CurLin.EndPoint)
            If SegItm.Length2D > 0 Then
              If SegmentList.Contains(SegLst, SegItm.BegPnt, SegItm.EndPnt) = False Then SegLst.Add(SegItm)
            End If
          Next
          Dim LinCol As New DBObjectCollection
          For Each SegInf As Segment In SegLst
            Dim NewPt1 As New Point3d(SegInf.BegPnt.X, SegInf.BegPnt.Y, 0)
            Dim NewPt2 As New Point3d(SegInf.EndPnt.X, SegInf.EndPnt.Y, 0)
            LinCol.Add(New Line(NewPt1, NewPt2))
          Next
          Try
            Dim RegCol As DBObjectCollection = Region.CreateFromCurves(LinCol)
            For Each RegItm As Region In RegCol
              If RegItm IsNot Nothing Then
                Dim PolCol As DBObjectCollection = SupExtRegion.ToPolylines(RegItm)
                If PolCol.Count = 1 Then
                  Using PolInf As Polyline = PolCol(0)
                    ' Only regions that convert to a single polyline with 3 or 4 vertices can
                    ' become faces.
                    If DotNetSupp.GenInteger.Between(PolInf.NumberOfVertices, 3, 4) = True Then
                      Dim RegPnt As New List(Of Point3d)
                      For Idx1 As Integer = 0 To PolInf.NumberOfVertices - 1
                        Dim Pt2d1 As Point2d = PolInf.GetPoint2dAt(Idx1)
                        For Idx2 As Integer = 0 To PntLst.Count - 1
                          ' A region vertex matches an original point when X and Y agree after
                          ' rounding to 4 decimals; the first match supplies the Z. Example:
                          ' vertex (100.00004, 50) rounds to (100.0000, 50.0000) and picks up
                          ' endpoint (100, 50, 12.3).
                          If DotNetSupp.GenDouble.RoundTo(PntLst(Idx2).X, 4) = DotNetSupp.GenDouble.RoundTo(Pt2d1.X, 4) Then
                            If DotNetSupp.GenDouble.RoundTo(PntLst(Idx2).Y, 4) = DotNetSupp.GenDouble.RoundTo(Pt2d1.Y, 4) Then
                              RegPnt.Add(PntLst(Idx2))
                              Exit For
                            End If
                          End If
                        Next
                      Next
                      ' A triangle is padded to four vertices by repeating its first point. A
                      ' vertex with no match leaves the count short, and no face is made for that
                      ' region.
                      If RegPnt.Count = 3 Then RegPnt.Add(RegPnt(0))
                      If RegPnt.Count = 4 Then
                        Dim FacRec As New Face
                        FacRec.SetDatabaseDefaults()
                        For Idx2 As Integer = 0 To 3
                          FacRec.SetVertexAt(Idx2, RegPnt(Idx2))
                        Next
                        ActBlr.AppendEntity(FacRec)
                        ActTrn.AddNewlyCreatedDBObject(FacRec, True)
                        NewCnt += 1
                      End If
                    End If
                  End Using
                End If
                PolCol.Dispose()
              End If
              RegItm.Dispose()
            Next
            ' The source lines are erased only when DELOBJ is 1.
            If Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("DELOBJ") = 1 Then
              SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, Faces)
            End If
            EchoString(ActEdt, "DS> Restored (" & NewCnt & ") 3dFace Objects", True)
          Catch ex As System.Exception
            MsgBox("Error Building Region Collection", MsgBoxStyle.Exclamation, "3dFace Reconstruct")
          Finally
            For Each LinItm As Line In LinCol
              LinItm.Dispose()
            Next
          End Try
        Case "STATS"
          ' Faces with three unique points give one triangle. Others are split along the 0-2
          ' diagonal into (0,1,2) and (0,2,3). Statistics returns name/value text pairs, which are
          ' shown in a grid.
          Dim TriLst As New List(Of Triangle)
          For Each ObjId As ObjectId In Faces
            Dim FacInf As Face = ObjId.GetObject(OpenMode.ForRead)
            Dim PntLst As List(Of Point3d) = SupExtFace.Points(FacInf)
            Dim PntUni As List(Of Point3d) = SupExtFace.UniquePoints(FacInf)
            If PntUni.Count = 3 Then
              TriLst.Add(New Triangle(PntUni))
            Else
              TriLst.Add(New Triangle(PntLst(0), PntLst(1), PntLst(2), 0))
              TriLst.Add(New Triangle(PntLst(0), PntLst(2), PntLst(3), 0))
            End If
          Next
          Dim DicStat As Dictionary(Of String, String) = TriangleList.Statistics(TriLst)
          Using DatGrd As New DataGridView
            DotNetSupp.GenDataGrid.FillFromDictionary(DatGrd, DicStat)
            SupExtDataGrid.PromptOutput(DatGrd)
          End Using
        Case "SUBDIVIDE"
          ' The division count must be a positive integer, default 10. SubDivide's faces are added
          ' alongside the originals, which are kept.
          Dim IntPmt As New PromptIntegerOptions(vbCrLf & "DS> Number of Divisions:") With {.AllowZero = False, .AllowNegative = False, .DefaultValue = 10}
          Dim IntGet As PromptIntegerResult = ActEdt.GetInteger(IntPmt)
          If IntGet.Status = PromptStatus.OK Then
            For Each ObjId As ObjectId In Faces
              Dim FacInf As Face = ObjId.GetObject(OpenMode.ForRead)
              Dim FacCol As List(Of Face) = SupExtFace.SubDivide(FacInf, IntGet.Value)
              For Each FacLoc As Face In FacCol
                FacLoc.SetDatabaseDefaults()
                ActBlr.AppendEntity(FacLoc)
                ActTrn.AddNewlyCreatedDBObject(FacLoc, True)
              Next
            Next
          End If
      End Select
      ActTrn.Commit()
    End Using
  End Sub
  ''' <summary>
  ''' Draws cross lines over a stream. At stations along a 3D polyline centerline, spaced in plan by
  ''' the entered distance, it casts a ray to each side against the ground surface. When both rays
  ''' hit, it adds a line between the two hits in model space. The interval is remembered in the
  ''' registry.
  ''' </summary>
  Public Sub ValleyFill()
    SetCommandHelp(ActEdt, "")
    Dim CmdKey As String = "SurValFil"
    Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
      Dim ActBlt As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
      EchoString(ActEdt, "DS> Select Ground Surface ...", True)
      Dim SurInf As SurfaceInfo = EditorSelect()
      If SurInf.ValRes Then
        Dim PltPmt As New PromptEntityOptions(vbLf & "DS> Select Stream Centerline:")
        PltPmt.SetRejectMessage("DS> Invalid Object Selected !!!")
        PltPmt.AddAllowedClass(GetType(Polyline3d), True)
        Dim PltGet As PromptEntityResult = ActEdt.GetEntity(PltPmt)
        If PltGet.Status = PromptStatus.OK Then
          Dim DisPmt As New PromptDistanceOptions(vbCrLf & "DS> Distance Along Interval:") With {.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("MapWorks", CmdKey, "IntVal", 10.0), .AllowNone = True}
          Dim DisInt As PromptDoubleResult = ActEdt.GetDistance(DisPmt)
          If DisInt.Status = PromptStatus.OK AndAlso DisInt.Value > 0 Then
            Dim PlnCrv As Curve = Nothing
            DotNetSupp.GenRegistry.RegPutValue("MapWorks", CmdKey, "IntVal", DisInt.Value)
            ' Only a 3D polyline yields a curve, which matches the single class the entity prompt
            ' allows.
            Select Case PltGet.ObjectId.ObjectClass.Name
              Case "AcDb3dPolyline"
                PlnCrv = PltGet.ObjectId.GetObject(OpenMode.ForRead)
            End Select
            If PlnCrv IsNot Nothing Then
              ' Stations are measured on a flattened copy so the spacing is in plan. Each station
              ' is then moved to the closest point on the 3D curve. Example: a plan length of 95
              ' with interval 10 gives stations 0, 10 … 90, ten in all.
              Dim FlaCur As Curve = SupExtCurve.Flattened(PlnCrv)
              Dim LenCur As Double = SupExtCurve.Length2D(FlaCur)
              ' Activate and Deactivate bracket all surface queries in the station loop.
              Surfaces.Activate(SurInf.SurNam)
              For Dist As Double = 0 To LenCur Step DisInt.Value
                Dim StaPnt As Point3d = FlaCur.GetPointAtDist(Dist)
                Dim DivPnt As Point3d = PlnCrv.GetClosestPointTo(StaPnt, False)
                Dim PltDir As Double = SupExtCurve.DirectionAtPoint(FlaCur, StaPnt, 0.01)
                ' The two scan directions are the stream direction plus 270 and plus 90, on
                ' opposite sides perpendicular to it. The reference points one unit away only set
                ' each ray's direction for Surfaces.Intersection.
                Dim ScnDr1 As Double = PltDir + 270
                Dim ScnDr2 As Double = PltDir + 90
                Dim ScnRef1 As Point3d = SupExtPoint3d.PointPolar(DivPnt, ScnDr1, 1)
                Dim ScnRef2 As Point3d = SupExtPoint3d.PointPolar(DivPnt, ScnDr2, 1)
                Dim SecPnt1 As Point3d = Surfaces.Intersection(SurInf.SurNam, DivPnt, ScnRef1)
                Dim SecPnt2 As Point3d = Surfaces.Intersection(SurInf.SurNam, DivPnt, ScnRef2)
                ' A Z above zero on both sides counts as two hits. Otherwise no line is added for
                ' that station.
                If SecPnt1.Z > 0 AndAlso SecPnt2.Z > 0 Then
                  Dim LinId As ObjectId = SupExtBlockRec.AddLine(ActBlt, SecPnt1, SecPnt2)
                End If
              Next
              Surfaces.Deactivate()
            End If
          End If
        End If
      End If
      ActTrn.Commit()
    End Using
  End Sub


  ''' <summary>
  ''' Imports one or more surface files, each keyed by its file name without extension. An extension
  ''' found in the grid import filters goes to ImportGrid; otherwise one found in the TIN filters
  ''' goes to ImportTin. A file matching neither is passed over, though its timing message is still
  ''' echoed.
  ''' </summary>
  Public Sub Import()
    SetCommandHelp(ActEdt, "")
    Using DlgIns As New OpenFileDialog With {.Title = "Select Surface Files", .Filter = DotNetSupp.GenSystem.ExtFilters(ComSurFileIO.SurImpFmtList), .Multiselect = True}
      If DlgIns.ShowDialog() = Windows.Forms.DialogResult.OK Then
        ' The filter strings are upper-cased once, so each file's upper-cased extension can be
        ' found in them with Contains.
        Dim ValGrd As String = DotNetSupp.GenSystem.ExtString(GridSupport.GrdImportFilters).ToUpper
        Dim ValTin As String = DotNetSupp.GenSystem.ExtString(TinSupport.TinImportFilters).ToUpper
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
          For Each FilNam As String In DlgIns.FileNames
            Dim StaTim As Date = Now
            Dim RecKey As String = System.IO.Path.GetFileNameWithoutExtension(FilNam)
            EchoString(ActEdt, "DS> Importing File [" & RecKey & "] ... ", False)
            DotNetSupp.GenSystem.DoEvents()
            Dim FilExt As String = System.IO.Path.GetExtension(FilNam).ToUpper
            If ValGrd.Contains(FilExt) = True Then
              Surfaces.ImportGrid(FilNam, RecKey, "")
            ElseIf ValTin.Contains(FilExt) = True Then
              Surfaces.ImportTin(FilNam, RecKey, "")
            End If
            EchoString(ActEdt, "DS> Importing File [" & RecKey & "] ... " & Now.Subtract(StaTim).TotalSeconds.ToString("0.0000 Seconds"), True)
            DotNetSupp.GenSystem.DoEvents()
          Next
          ActTrn.Commit()
        End Using
      End If
    End Using
  End Sub
  ''' <summary>
  ''' Edits surface elevations inside a closed boundary, or through elevation tags. The surface is
  ''' selected first in its own short transaction. The method choice, and for Boundary the Absolute
  ''' or Relative choice, are remembered in the registry.
  ''' </summary>
  Public Sub PointEdit()
    SetCommandHelp(ActEdt, "")
    Dim SurInf As New SurfaceInfo
    Dim CmdKey As String = "SurPntEdt"
    Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
      EchoString(ActEdt, "DS> Select Surface ...", True)
      SurInf = EditorSelect()
      ActTrn.Commit()
    End Using
    If SurInf.ValRes = False Then Return
    Dim PrsOpt As New PromptKeywordOptions(vbCrLf & "DS> Method:")
    PrsOpt.Keywords.Add("Boundary")
    PrsOpt.Keywords.Add("Tags")
    PrsOpt.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("MapWorks", CmdKey, "MthOpt", "Boundary")
    Dim GetPrs As PromptResult = ActEdt.GetKeywords(PrsOpt)
    If GetPrs.Status <> PromptStatus.OK AndAlso GetPrs.Status <> PromptStatus.Keyword Then Return
    DotNetSupp.GenRegistry.RegPutValue("MapWorks", CmdKey, "MthOpt", GetPrs.StringResult)
    Select Case GetPrs.StringResult

      Case "Boundary"
        Dim PltPmt As New PromptEntityOptions(vbCrLf & "DS> Closed Object:")
        Dim FilAry As New List(Of TypedValue)
        FilAry.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim PltGet As PromptEntityResult = ActEdt.GetEntity(PltPmt)
        If PltGet.Status <> PromptStatus.OK Then Return
        Dim VerPmt As New PromptKeywordOptions(vbCrLf & "DS> Change:")
        VerPmt.Keywords.Add("Absolute")
        VerPmt.Keywords.Add("Relative")
        VerPmt.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("MapWorks", CmdKey, "VerOpt", "Absolute")
        Dim GetOpt As PromptResult = ActEdt.GetKeywords(VerPmt)
        If GetOpt.Status <> PromptStatus.OK AndAlso GetOpt.Status <> PromptStatus.Keyword Then Return
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
          ' ChgVal is 1 for Absolute and -1 for Relative. The entered value either replaces each
          ' enclosed point's Z or is added to it. Example: a point at Z 101.2 becomes 100 with
          ' Absolute 100, or 101.7 with Relative 0.5.
          Dim ChgVal% = IIf((GetOpt.StringResult = "Absolute"), 1, -1)
          Dim PltEnt As Entity = PltGet.ObjectId.GetObject(OpenMode.ForRead)
          Dim PltNod As List(Of Point3d) = SupExtEntity.Points(PltEnt, -1)
          ' The boundary vertices and their extents are passed to PntInPoly, which tests each TIN
          ' point against the polygon.
          Dim ObjExt As Extents3d = SupExtPoint3d.Extents(PltNod)
          Dim UsrPmt As New PromptDoubleOptions(vbCrLf & "DS> " & GetOpt.StringResult & " Value:") With {.DefaultValue = SupExtEntity.GetElevation(PltEnt)}
          Dim UsrGet As PromptDoubleResult = ActEdt.GetDouble(UsrPmt)
          If UsrGet.Status = PromptStatus.OK Then
            DotNetSupp.GenRegistry.RegPutValue("MapWorks", CmdKey, "VerOpt", GetOpt.StringResult)
            Dim LngAdj As Double = 0
            Dim StrKey As String = Surfaces.KeyName(SurInf.SurNam)
            ' TIN keys start with "TIN[". The edited list is assigned back to Points before
            ' SaveTin stores the surface.
            If StrKey.StartsWith("TIN[") = True Then
              Dim TinPnt As New TinSurface
              TinPnt.LoadTin(StrKey, False)
              Dim TinLoc As List(Of Point3d) = TinPnt.Points
              For Idx1 As Integer = 0 To TinLoc.Count - 1
                Dim NodLoc As Point3d = TinLoc(Idx1)
                If SupExtMath.PntInPoly(NodLoc, ObjExt, PltNod, False) = True Then
                  LngAdj = IIf((ChgVal = 1), UsrGet.Value, NodLoc.Z + UsrGet.Value)
                  NodLoc = New Point3d(NodLoc.X, NodLoc.Y, LngAdj)
                  TinLoc(Idx1) = NodLoc
                End If
              Next
              TinPnt.Points = TinLoc
              TinPnt.SaveTin("")
              TinPnt = Nothing
            ElseIf StrKey.StartsWith("GRD[") = True Then
              Dim GrdSrf As New GridSurface
              GrdSrf.LoadGrid(StrKey)
              GrdSrf = Nothing
            End If
          End If
          ActTrn.Commit()
        End Using
        ' Regen refreshes the display after the surface data has been changed.
        ActEdt.Regen()
      Case "Tags"
        Dim PntOpt1 As New PromptPointOptions(vbCrLf & "DS> First Corner:")
        Dim PntGet1 As PromptPointResult = ActEdt.GetPoint(PntOpt1)
        If PntGet1.Status <> PromptStatus.OK Then Return
        Dim PntOpt2 As New PromptCornerOptions(vbCrLf & "DS> Other Corner:", PntGet1.Value)
        Dim PntGet2 As PromptPointResult = ActEdt.GetCorner(PntOpt2)
        If PntGet2.Status <> PromptStatus.OK Then Return
        Dim ObjRec As New Extents3d
        ObjRec.AddPoint(PntGet1.Value)
        ObjRec.AddPoint(PntGet2.Value)
        Dim ZLoc As New List(Of Point3d)
        Dim MtxLst As New List(Of ObjectId)
        ' LUPREC sets the number of decimals in tag text. With LUPREC 3 the format is F3, so
        ' 101.25 shows as 101.250.
        Dim IniPrc As Integer = CInt(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("LUPREC"))
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
          Dim ActBlt As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
          ' Each point in ZLoc gets an MText tag showing its Z. The ids are kept so all tags can
          ' be erased once editing ends.
          For Each ZVal As Point3d In ZLoc
            Using MtxIns As New MText
              MtxIns.SetDatabaseDefaults()
              MtxIns.Location = ZVal
              MtxIns.Contents = ZVal.Z.ToString("F" & IniPrc.ToString)
              ActBlt.AppendEntity(MtxIns)
              ActTrn.AddNewlyCreatedDBObject(MtxIns, True)
              MtxLst.Add(MtxIns.ObjectId)
            End Using
          Next
          ActTrn.Commit()
        End Using
        Dim ExtPmt As Boolean = False
        ' Tags are edited one at a time until Enter or a non-OK pick. Each edit commits its own
        ' transaction, so earlier edits survive a later cancel.
        Do Until ExtPmt = True
          Dim PltPmt As New PromptEntityOptions(vbLf & "DS> Select Tag:")
          PltPmt.SetRejectMessage("DS> Selected Object Was Not Mtext !!!")
          PltPmt.AddAllowedClass(GetType(MText), True)
          PltPmt.AllowNone = True
          Dim PltGet As PromptEntityResult = ActEdt.GetEntity(PltPmt)
          If PltGet.Status = PromptStatus.OK Then
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
              Dim MtxVar As MText = PltGet.ObjectId.GetObject(OpenMode.ForWrite)
              Dim UsrPmt As New PromptDoubleOptions(vbCrLf & "DS> New Elevation:") With {.DefaultValue = MtxVar.Location.Z}
              Dim UsrZ As PromptDoubleResult = ActEdt.GetDouble(UsrPmt)
              If UsrZ.Status = PromptStatus.OK Then
                MtxVar.Contents = UsrZ.Value.ToString("F" & IniPrc.ToString)
                SupExtPoint3d.SetElevAbsolute(MtxVar.Location, UsrZ.Value)
              End If
              ActTrn.Commit()
            End Using
          Else
            ExtPmt = True
          End If
        Loop
        ' The tags created above are erased in a final transaction.
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
          SupExtDatabase.ObjectErase(ActDbs, MtxLst)
          ActTrn.Commit()
        End Using
        ActEdt.Regen()
    End Select
  End Sub
  ''' <summary>
  ''' Builds a new TIN surface from the points of any selected objects. It can optionally replace
  ''' each point's elevation with a value derived from how many other points lie nearby. The surface
  ''' is saved under a date-time key and needs more than two distinct points.
  ''' </summary>
  Public Sub QuickMake()
    SetCommandHelp(ActEdt, "")
    Dim CmdKey As String = "SurQuiMak"
    Dim FilterList As New List(Of TypedValue)
    EchoString(ActEdt, "DS> Select Surface Objects ...", True)
    ' A start filter of "*" accepts every entity type.
    FilterList.Add(New TypedValue(DxfCode.Start, "*"))
    Dim Filter As New SelectionFilter(FilterList.ToArray)
    Dim SSet As PromptSelectionResult = ActEdt.GetSelection(Filter)
    If SSet.Value Is Nothing Then Return
    Dim PrsOpt As New PromptKeywordOptions(vbLf & "DS> Option:")
    PrsOpt.Keywords.Add("Density")
    PrsOpt.Keywords.Add("Standard")
    PrsOpt.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("MapWorks", CmdKey, "PriOpt", "Standard")
    Dim GetPrs As PromptResult = ActEdt.GetKeywords(PrsOpt)
    If GetPrs.Status <> PromptStatus.OK Then Return
    Dim AllNod As New List(Of Point3d)
    DotNetSupp.GenRegistry.RegPutValue("MapWorks", CmdKey, "PriOpt", GetPrs.StringResult)
    Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
      Dim ActBlt As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
      Dim StaTim As Date = Now
      EchoString(ActEdt, "DS> Collecting Points ... ", False)
      DotNetSupp.GenSystem.DoEvents()
      For Each ObjId As ObjectId In SSet.Value.GetObjectIds
        Dim ObjEnt As Entity = ObjId.GetObject(OpenMode.ForRead)
        Dim ObjNod As List(Of Point3d) = SupExtEntity.Points(ObjEnt, 0)
        AllNod.AddRange(ObjNod.ToArray)
      Next
      EchoString(ActEdt, "DS> Collecting Points ... " & Now.Subtract(StaTim).TotalSeconds.ToString("0.0000 Seconds"), True)
      DotNetSupp.GenSystem.DoEvents()
      ' Cancelling the radius or factor prompt skips the density step, but the surface is still
      ' built from the collected points.
      If GetPrs.StringResult = "Density" Then
        Dim DisPmt As New PromptDistanceOptions(vbCrLf & "DS> Search Radius:") With {.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("MapWorks", CmdKey, "DenRad", 10.0), .AllowNone = True}
        Dim DisGet As PromptDoubleResult = ActEdt.GetDistance(DisPmt)
        If DisGet.Status = PromptStatus.OK Then
          Dim FacPmt As New PromptKeywordOptions(vbLf & "DS> Elev Factor:")
          FacPmt.Keywords.Add("Add")
          FacPmt.Keywords.Add("Subtract")
          FacPmt.Keywords.Add("Multiply")
          FacPmt.Keywords.Add("Divide")
          FacPmt.Keywords.Add("None")
          FacPmt.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("MapWorks", CmdKey, "DenOpt", "None")
          FacPmt.AllowNone = True
          Dim FacGet As PromptResult = ActEdt.GetKeywords(FacPmt)
          If FacGet.Status = PromptStatus.OK Then
            Dim StaDen As Date = Now
            Dim NewLst As New List(Of Point3d)
            EchoString(ActEdt, "DS> Applying Density ... ", False)
            DotNetSupp.GenSystem.DoEvents()
            ' Every point is compared with every other, so work grows with the square of the
            ' count: 10,000 points need 100 million distance checks. Points equal to ObjPnt,
            ' including exact duplicates, are not counted.
            For Each ObjPnt As Point3d In AllNod
              Dim NodCnt As Integer = 0
              For Each Nodloc As Point3d In AllNod
                If ObjPnt.Equals(Nodloc) = False Then
                  If SupExtPoint3d.DistanceTo(ObjPnt, Nodloc, False) <= DisGet.Value Then NodCnt += 1
                End If
              Next
              Dim ObjElv As Double = ObjPnt.Z
              ' Example with 3 neighbours and Z 50: Add gives 53, Subtract 47, Multiply 150,
              ' Divide 16.667 and None 3. Divide leaves Z unchanged when no neighbours are found.
              Select Case FacGet.StringResult
                Case "Add" : ObjElv += NodCnt
                Case "Subtract" : ObjElv -= NodCnt
                Case "Multiply" : ObjElv *= NodCnt
                Case "Divide" : If NodCnt > 0 Then ObjElv /= NodCnt
                Case "None" : ObjElv = NodCnt
              End Select
              NewLst.Add(New Point3d(ObjPnt.X, ObjPnt.Y, ObjElv))
            Next
            AllNod = New List(Of Point3d)(NewLst.ToArray)
            EchoString(ActEdt, "DS> Applying Density ... " & Now.Subtract(StaDen).TotalSeconds.ToString("0.0000 Seconds"), True)
            DotNetSupp.GenSystem.DoEvents()
            DotNetSupp.GenRegistry.RegPutValue("MapWorks", CmdKey, "DenRad", DisGet.Value)
            DotNetSupp.GenRegistry.RegPutValue("MapWorks", CmdKey, "DenOpt", FacGet.StringResult)
            NewLst.Clear()
          End If
        End If
      End If
      ' Duplicates are removed only after the density step. A triangulation needs at least three
      ' points, hence the count test.
      SupExtPoint3d.PurgeDups(AllNod, False)
      If AllNod.Count > 2 Then
        Dim StaMak As Date = Now
        Dim SurKey As String = DotNetSupp.GenDateTime.DateTimeKey(Nothing)
        EchoString(ActEdt, "DS> Creating TinSurface [" & SurKey & "] with (" & AllNod.Count & ") Points ... ", False)
        DotNetSupp.GenSystem.DoEvents()
        Dim TinSrc As New TinSurface
        ' The points are set, triangulated by Build, and only then stored under SurKey by SaveTin.
        TinSrc.SetPoints(AllNod)
        TinSrc.Build(True)
        TinSrc.SaveTin(SurKey)
        TinSrc = Nothing
        Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("USERS4", "Surfaces")
        EchoString(ActEdt, "DS> Creating TinSurface [" & SurKey & "] with (" & AllNod.Count & ") Points ... " & Now.Subtract(StaMak).TotalSeconds.ToString("0.000 Seconds"), True)
        DotNetSupp.GenSystem.DoEvents()
      End If
      ActTrn.Commit()
    End Using
  End Sub
  ''' <summary>
  ''' Converts cross-section drawings into plan 3D polylines along an alignment. Tag places station
  ''' and elevation MText at section reference points, and Breaks places numbered text at break
  ''' points. Interval sets the station step that Tag uses. Process reads the section polylines with
  ''' these annotations and writes one 3D polyline per section and one per break name.
  ''' </summary>
  Public Sub SectToPlan()
    SetCommandHelp(ActEdt, "")
    Dim IntVal As Double = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "SurCnvSec", "IntVal", 100.0)
    EchoString(ActEdt, "DS> Current Interval (" & IntVal.ToString("0.00") & ")", True)
    Dim OpnOpt As New PromptKeywordOptions(vbCrLf & "DS> Option ")
    OpnOpt.Keywords.Add("Breaks")
    OpnOpt.Keywords.Add("Interval")
    OpnOpt.Keywords.Add("Process")
    OpnOpt.Keywords.Add("Tag")
    OpnOpt.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "SurCnvSec", "KeyOpt", "Tag")
    Dim GetOpt As PromptResult = ActEdt.GetKeywords(OpnOpt)
    If GetOpt.Status <> PromptStatus.OK Then Return
    DotNetSupp.GenRegistry.RegPutValue("MapWorks", "SurCnvSec", "KeyOpt", GetOpt.StringResult)
    Select Case GetOpt.StringResult.ToUpper
      Case "BREAKS"
        ' Each "#" in the break ID is replaced by a running number starting at 1, so "EP#" gives
        ' EP1, EP2 and so on. Text without "#" repeats unchanged.
        Dim UsrPmt As New PromptStringOptions(vbCrLf & "DS> Break ID String:") With {.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("MapWorks", "SurCnvSec", "IdsOpt", "EP#")}
        Dim UsrGet As PromptResult = ActEdt.GetString(UsrPmt)
        If UsrGet.Status <> PromptStatus.OK Then Return
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "SurCnvSec", "IdsOpt", UsrGet.StringResult)
        Dim IniOsn As Integer = Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("OSMODE")
        EchoString(ActEdt, "DS> Osnap set to EndPoint ...", True)
        ' OSMODE 1 is Endpoint snap alone. The previous value is restored when the loop ends.
        Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("OSMODE", 1)
        Dim IdsExt As Boolean = False
        Dim NumStr As Integer = 1
        Do Until IdsExt = True
          Dim PntOpt As New PromptPointOptions(vbCrLf & "DS> Break Point:") With {.AllowNone = True}
          Dim GetPnt As PromptPointResult = ActEdt.GetPoint(PntOpt)
          If GetPnt.Status <> PromptStatus.OK Then
            IdsExt = True
          Else
            Dim UsrVal As String = UsrGet.StringResult
            UsrVal = UsrVal.Replace("#", NumStr.ToString)
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
              Dim ActBlt As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
              Dim StrDbt As New DBText
              StrDbt.SetDatabaseDefaults()
              StrDbt.TextString = UsrVal
              ' Break text is a quarter of TEXTSIZE high and centred on the pick through
              ' AlignmentPoint. Process later matches that same point against polyline vertices.
              StrDbt.Height = ActDbs.Textsize * 0.25
              StrDbt.HorizontalMode = TextHorizontalMode.TextCenter
              StrDbt.VerticalMode = TextVerticalMode.TextVerticalMid
              StrDbt.AlignmentPoint = GetPnt.Value
              ActBlt.AppendEntity(StrDbt)
              ActTrn.AddNewlyCreatedDBObject(StrDbt, True)
              ActTrn.Commit()
            End Using
            NumStr = NumStr + 1
          End If
        Loop
        Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("OSMODE", IniOsn)
      Case "INTERVAL"
        Dim UsrPmt As New PromptDoubleOptions(vbCrLf & "DS> Interval Value:") With {.DefaultValue = IntVal}
        Dim UsrGet As PromptDoubleResult = ActEdt.GetDouble(UsrPmt)
        If UsrGet.Status <> PromptStatus.OK Then Return
        IntVal = UsrGet.Value
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "SurCnvSec", "IntVal", IntVal)
      Case "PROCESS"
        Dim AlnInf As AlignInfo = Alignments.SelectAlignment()
        If AlnInf.HorOid.IsValid = False Then Return
        ActEdt.WriteMessage(vbLf & "DS> Select Section Polylines, Break & Tag Annotation  ...")
        Dim TypFac As New List(Of TypedValue)
        TypFac.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE,MTEXT,TEXT"))
        Dim Filter As New SelectionFilter(TypFac.ToArray)
        Dim SSet As PromptSelectionResult = ActEdt.GetSelection(Filter)
        If SSet.Status <> PromptStatus.OK Then Return
        ' Exaggeration may not be zero, because vertical drawing distances are divided by it.
        Dim UsrPmt As New PromptDoubleOptions(vbCrLf & "DS> Exaggeration:") With {.DefaultValue = 1, .AllowZero = False}
        Dim UsrGet As PromptDoubleResult = ActEdt.GetDouble(UsrPmt)
        If UsrGet.Status <> PromptStatus.OK Then Return
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
          Dim ActBlt As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
          Dim ErsOid As New List(Of ObjectId)
          Dim TagOid As New Dictionary(Of String, ObjectId)
          Dim TagLst As New Dictionary(Of Point2d, String)
          Dim RefPnt As New Dictionary(Of Point3d, Point2d)
          Dim BrkPnt As New Dictionary(Of String, SortedDictionary(Of Double, Point3d))
          ' Selected objects are sorted into three groups. DBText becomes break tags keyed by plan
          ' alignment point, MText becomes reference tags carrying station and elevation, and
          ' everything else goes to ErsOid as section polylines. Dictionary.Add throws if two
          ' break texts share an alignment point or two reference tags share a location.
          For Each ObjId As ObjectId In SSet.Value.GetObjectIds
            Dim CurEnt As Entity = ObjId.GetObject(OpenMode.ForRead)
            If TypeOf (CurEnt) Is DBText Then
              Dim TxtVar As DBText = CType(CurEnt, DBText)
              TagLst.Add(SupExtPoint3d.To2D(TxtVar.AlignmentPoint), TxtVar.TextString)
              ' The first text with each string sets the layer for that break's polyline and
              ' starts its station-sorted point list.
              If BrkPnt.ContainsKey(TxtVar.TextString) = False Then
                TagOid.Add(TxtVar.TextString, TxtVar.LayerId)
                BrkPnt.Add(TxtVar.TextString, New SortedDictionary(Of Double, Point3d))
              End If
            ElseIf TypeOf (CurEnt) Is MText Then
              Dim TxtVar As MText = CType(CurEnt, MText)
              Dim TxtLst As List(Of String) = New List(Of String)(TxtVar.Text.Split(Chr(13)))
              If TxtLst.Count > 1 Then
                Dim TxtLoc As Double = DotNetSupp.GenStrings.ToDouble(TxtLst(0))
                Dim TxtElv As Double = DotNetSupp.GenStrings.ToDouble(TxtLst(1))
                Dim TxtPnt As New Point3d(TxtVar.Location.X, TxtVar.Location.Y, TxtElv)
                RefPnt.Add(TxtVar.Location, New Point2d(TxtLoc, TxtElv))
              End If
            Else
              ErsOid.Add(ObjId)
            End If
          Next
          If RefPnt.Count > 0 Then
            For Each SecOid As ObjectId In ErsOid
              Dim SecPln As Polyline = SecOid.GetObject(OpenMode.ForRead)
              ' Each section takes its station and elevation from the reference tag nearest the
              ' centre of the polyline's extents.
              Dim PltCnt As Point3d = SupExtExtents3d.Center(SecPln.GeometricExtents)
              Dim TagPnt As New List(Of Point2d)
              Dim RefStn As Double = 0
              Dim RefElv As Double = 0
              Dim RefPt3 As Point3d = Nothing
              Dim LstDst As Double = Double.MaxValue
              For Each ObjPnt As KeyValuePair(Of Point3d, Point2d) In RefPnt
                Dim ObjDst As Double = SupExtMath.Distance(PltCnt, ObjPnt.Key, False)
                If ObjDst < LstDst Then
                  RefStn = ObjPnt.Value.X
                  RefElv = ObjPnt.Value.Y
                  RefPt3 = ObjPnt.Key
                  LstDst = ObjDst
                End If
              Next
              Dim RptPnt As New List(Of Point3d)
              For Idx1 As Integer = 0 To SecPln.NumberOfVertices - 1
                Dim SecPnt As Point2d = SecPln.GetPoint2dAt(Idx1)
                ' Offset is measured from the tag's insertion point. Elevation is the reference
                ' elevation plus the vertical drawing distance divided by the exaggeration. Example:
                ' tag at (500,200), station 1200, elevation 150, exaggeration 1. A vertex at
                ' (520,203) gives offset 20 and elevation 153.
                Dim SecSta As Double = SecPnt.X - RefPt3.X
                Dim SecElv As Double = (SecPnt.Y - RefPt3.Y) / UsrGet.Value
                Dim RptElv As Double = RefElv + SecElv
                Dim BasNor As Double
                Dim BasEas As Double
                ' PointLocation converts station and offset into northing and easting. Vertices it
                ' cannot place are left out of the 3D polyline.
                If Alignments.PointLocation(AlnInf.HorOid, RefStn, SecSta, BasNor, BasEas) = True Then
                  RptPnt.Add(New Point3d(BasEas, BasNor, RptElv))
                  ' A vertex that exactly equals a break text's alignment point adds its 3D point
                  ' to that break under the section station, keeping the first per station. The
                  ' SortedDictionary keeps each break's points ordered by station.
                  If TagLst.ContainsKey(SecPnt) = True Then
                    Dim NamStr As String = TagLst.Item(SecPnt)
                    Dim EleLst As SortedDictionary(Of Double, Point3d) = BrkPnt.Item(NamStr)
                    If EleLst.ContainsKey(RefStn) = False Then
                      EleLst.Add(RefStn, New Point3d(BasEas, BasNor, RptElv))
                    End If
                    BrkPnt.Item(NamStr) = EleLst
                  End If
                End If
              Next
              ' The new 3D polyline copies layer, color and other properties from its source
              ' section polyline.
              Using RecPln As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(RptPnt), False)
                RecPln.SetDatabaseDefaults()
                RecPln.SetPropertiesFrom(SecPln)
                ActBlt.AppendEntity(RecPln)
                ActTrn.AddNewlyCreatedDBObject(RecPln, True)
              End Using
            Next
            ' Each break name yields one open 3D polyline through its points in station order, on
            ' the layer of its first text.
            For Each BrkItm As KeyValuePair(Of String, SortedDictionary(Of Double, Point3d)) In BrkPnt
              Dim SegPnt As New List(Of Point3d)
              For Each StnPnt As KeyValuePair(Of Double, Point3d) In BrkItm.Value
                SegPnt.Add(StnPnt.Value)
              Next
              Using RecPln As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(SegPnt), False)
                RecPln.SetDatabaseDefaults()
                RecPln.LayerId = TagOid.Item(BrkItm.Key)
                ActBlt.AppendEntity(RecPln)
                ActTrn.AddNewlyCreatedDBObject(RecPln, True)
              End Using
            Next
          Else
            EchoString(ActEdt, "DS> Error: No Tag Mtext Objects Selected !!!", True)
          End If
          ActTrn.Commit()
        End Using
      Case "TAG"
        Dim LastStation As Double
        Dim LastElevation As Double
        Dim ExtLop As Boolean = False
        ' Each pass asks for a point, a station and an elevation, then adds MText holding them as
        ' two paragraphs. The station default advances by the stored interval from the previous
        ' default, not from the entered value. The elevation default becomes the last value
        ' entered. Example: interval 100 gives station defaults 0, 100, 200 whatever is typed.
        Do Until ExtLop = True
          Dim PntOpt As New PromptPointOptions(vbCrLf & "DS> Mark Point:")
          Dim PntGet As PromptPointResult = ActEdt.GetPoint(PntOpt)
          If PntGet.Status <> PromptStatus.OK Then ExtLop = True : Exit Do
          Dim PmtSta As New PromptDoubleOptions(vbCrLf & "DS> Station Value:") With {.DefaultValue = LastStation, .UseDefaultValue = True}
          Dim GetSta As PromptDoubleResult = ActEdt.GetDouble(PmtSta)
          If GetSta.Status <> PromptStatus.OK Then ExtLop = True : Exit Do
          Dim PmtEle As New PromptDoubleOptions(vbCrLf & "DS> Elevation Value:") With {.DefaultValue = LastElevation, .UseDefaultValue = True}
          Dim GetEle As PromptDoubleResult = ActEdt.GetDouble(PmtEle)
          If GetEle.Status <> PromptStatus.OK Then ExtLop = True : Exit Do
          Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim ActBlt As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
            Dim StnTag As New MText
            StnTag.SetDatabaseDefaults()
            StnTag.Contents = GetSta.Value.ToString & "\P" & GetEle.Value.ToString
            StnTag.Attachment = AttachmentPoint.MiddleCenter
            StnTag.Location = PntGet.Value
            StnTag.Width = 0
            ActBlt.AppendEntity(StnTag)
            ActTrn.AddNewlyCreatedDBObject(StnTag, True)
            ActTrn.Commit()
          End Using
          LastElevation = GetEle.Value
          LastStation += IntVal
        Loop
    End Select
  End Sub
  ''' <summary>
  ''' Finds the level at which a depression spills. Starting at its low point, it raises contour
  ''' levels until closed contours stop enclosing that point. It then draws the enclosing contours,
  ''' marks downhill directions beyond the final contour, and groups the polylines. Keywords at the
  ''' first prompt change and save the settings; the loop ends after one rectangle or on Esc.
  ''' </summary>
  Public Sub SpillPoint()
    SupExtEditor.DrawClear(ActEdt)
    SetCommandHelp(ActEdt, "")

    Dim DstIns As Double
    Dim StdInt As Double
    Dim DenSty As Double
    Dim EndCmd As Boolean = False
    Dim CmdKey As String = "SurPndSpl"
    ' NewGrp keys both the group created for the contours and the report dialog opened after the
    ' loop.
    Dim NewGrp As String = DotNetSupp.GenDateTime.DateTimeKey(Nothing)
    StdInt = DotNetSupp.GenRegistry.RegGetValue("MapWorks", CmdKey, "ConInt", 0.5)
    DstIns = DotNetSupp.GenRegistry.RegGetValue("MapWorks", CmdKey, "PrjDis", 5.0)
    DenSty = DotNetSupp.GenRegistry.RegGetValue("MapWorks", CmdKey, "DenVal", 0.0)
    Dim RepOut As Boolean = DotNetSupp.GenRegistry.RegGetValue("MapWorks", CmdKey, "ShoRep", False)
    Do Until EndCmd = True
      EchoString(ActEdt, String.Format("DS> Interval:{0}, Project:{1}, Densify:{2}, Report:{3}", StdInt.ToString("0.0"), DstIns.ToString("0.0"), DenSty.ToString("0.0"), RepOut), True)
      EchoString(ActEdt, "DS> Define Rectangle Enclosing Potential Low Point ...", True)
      Dim PntOpt1 As New PromptPointOptions(vbCrLf & "DS> First Corner:")
      PntOpt1.Keywords.Add("Densify")
      PntOpt1.Keywords.Add("Interval")
      PntOpt1.Keywords.Add("Project")
      PntOpt1.Keywords.Add("Report")
      PntOpt1.AllowNone = True
      Dim PntGet1 As PromptPointResult = ActEdt.GetPoint(PntOpt1)
      ' A keyword changes one setting and returns to the prompt, and Enter also returns to it.
      ' Only Esc ends the command without processing.
      If PntGet1.Status <> PromptStatus.OK Then
        If PntGet1.Status = PromptStatus.Keyword Then
          Select Case PntGet1.StringResult
            Case "Densify"
              Dim DblPnt As New PromptDoubleOptions(vbCrLf & "DS> Densify Final Contour:") With {.AllowZero = True, .AllowNone = True, .DefaultValue = DenSty}
              Dim DblGet As PromptDoubleResult = ActEdt.GetDouble(DblPnt)
              If DblGet.Status <> PromptStatus.OK Then Continue Do
              DenSty = DblGet.Value
              DotNetSupp.GenRegistry.RegPutValue("MapWorks", CmdKey, "DenVal", DenSty)
            Case "Interval"
              Dim DblPnt As New PromptDoubleOptions(vbCrLf & "DS> Standard Contour Interval:") With {.AllowZero = False, .AllowNone = True, .DefaultValue = StdInt}
              Dim DblGet As PromptDoubleResult = ActEdt.GetDouble(DblPnt)
              If DblGet.Status <> PromptStatus.OK Then Continue Do
              StdInt = DblGet.Value
              DotNetSupp.GenRegistry.RegPutValue("MapWorks", CmdKey, "ConInt", StdInt)
            Case "Project"
              Dim DblPnt As New PromptDoubleOptions(vbCrLf & "DS> Spillway Project Distance:") With {.AllowZero = True, .AllowNone = True, .DefaultValue = DstIns}
              Dim DblGet As PromptDoubleResult = ActEdt.GetDouble(DblPnt)
              If DblGet.Status <> PromptStatus.OK Then Continue Do
              DstIns = DblGet.Value
              DotNetSupp.GenRegistry.RegPutValue("MapWorks", CmdKey, "PrjDis", DstIns)
            Case "Report"
              RepOut = Not RepOut
              DotNetSupp.GenRegistry.RegPutValue("MapWorks", CmdKey, "ShoRep", RepOut)
          End Select
        ElseIf PntGet1.Status = PromptStatus.Cancel Then
          EndCmd = True
        End If
      Else
        Dim PntOpt2 As New PromptCornerOptions(vbCrLf & "DS> Other Corner:", PntGet1.Value)
        Dim PntGet2 As PromptPointResult = ActEdt.GetCorner(PntOpt2)
        If PntGet2.Status = PromptStatus.OK Then
          Dim Rec3d As New Extents3d
          Rec3d.AddPoint(PntGet1.Value)
          Rec3d.AddPoint(PntGet2.Value)
          Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim SurInf As SurfaceInfo = EditorSelect()
            If SurInf.ValRes = True Then
              Dim NodLst As List(Of Point3d) = Surfaces.GetPoints(SurInf.SurNam, Rec3d)
              ' HighLow orders the surface points found inside the rectangle, and element 0 is
              ' used as the low point.
              Dim NodLoc As List(Of Point3d) = SupExtPoint3d.HighLow(NodLst)
              Dim PndPnt As Point3d = NodLoc(0)
              SupExtEditor.DrawTriangle(ActEdt, PndPnt, 4)
              EchoString(ActEdt, "DS> Lowest Point (" & SupExtPoint3d.ToStringXYZ(PndPnt, "0.00") & ") Shown ...", True)
              Dim CntPmt As New PromptPointOptions(vbLf & "DS> Depression Center (Enter to Use Point Shown):") With {.AllowNone = True}
              Dim CntGet As PromptPointResult = ActEdt.GetPoint(CntPmt)
              ' Enter keeps the low point. A picked point replaces it with the picked X and Y and
              ' the surface elevation there.
              If CntGet.Status = PromptStatus.OK Or CntGet.Status = PromptStatus.None Then
                If CntGet.Status = PromptStatus.OK Then
                  Dim NewElv As Double = Surfaces.ElevAtPoint(CntGet.Value, SurInf.SurNam)
                  PndPnt = New Point3d(CntGet.Value.X, CntGet.Value.Y, NewElv)
                  EchoString(ActEdt, vbLf & "DS> Picked Point Elevation:" & NewElv.ToString("0.00"), True)
                End If
                Dim TimSar As Date = Now
                Dim LstLvl As Double
                Dim FstLvl As Double
                Dim UppLvl As Double
                Dim SudCon As New List(Of List(Of Point3d))
                Dim ScmCon As New List(Of List(Of Point3d))
                Dim NewCon As New List(Of Point3d)
                ' A diamond 0.01 around the centre seeds ScmCon, so the output always contains at
                ' least this marker ring.
                NewCon.Add(SupExtPoint3d.North(PndPnt, 0.01))
                NewCon.Add(SupExtPoint3d.East(PndPnt, 0.01))
                NewCon.Add(SupExtPoint3d.South(PndPnt, 0.01))
                NewCon.Add(SupExtPoint3d.West(PndPnt, 0.01))
                ScmCon.Add(NewCon)

                LstLvl = Double.MinValue

                Dim ExtOpt As Extents3d = Surfaces.Extents(SurInf.SurNam)
                FstLvl = ExtOpt.MinPoint.Z
                UppLvl = ExtOpt.MaxPoint.Z

                ' Primary pass: contours are taken from the rounded start level up to the surface
                ' maximum at the standard interval. Closed contours enclosing the centre go to
                ' ScmCon, and LstLvl records the highest such level; all other contours go to
                ' SudCon. The pass stops at the first level above the start with no contours.
                ' Example: start 101.5, maximum 104.2 and interval 0.5 test six levels, 101.5
                ' through 104.0.
                Dim BegLvl As Double = DotNetSupp.GenDouble.RoundBy(PndPnt.Z, StdInt)
                For Level As Double = BegLvl To UppLvl Step StdInt
                  EchoString(ActEdt, "DS> Primary Evaluation:" & Level.ToString("0.00"), False)
                  Dim ConLst As List(Of List(Of Point3d)) = Surfaces.Contours(SurInf.SurNam, Level)
                  If ConLst.Count > 0 Then
                    For Each ConLoc As List(Of Point3d) In ConLst
                      Dim KepPnt As Boolean = False
                      If SupExtPoint3d.IsClosed(ConLoc) = True Then
                        If SupExtPoint3d.Encloses(ConLoc, PndPnt) = True Then
                          ScmCon.Add(ConLoc)
                          LstLvl = Level
                          KepPnt = True
                        End If
                      End If
                      If KepPnt = False Then
                        SudCon.Add(ConLoc)
                      End If
                    Next
                  ElseIf Level > BegLvl Then
                    Exit For
                  End If
                Next
                EchoString(ActEdt, "DS> Primary Evaluation Complete", True)
                Dim HghCon As New List(Of Point3d)
                ' Secondary pass: from just above LstLvl in 0.01 steps, each enclosing closed
                ' contour replaces HghCon and raises LstLvl, refining the spill level to 0.01. The
                ' pass stops only at a level with no contours at all.
                For Level As Double = LstLvl + 0.01 To UppLvl Step 0.01
                  EchoString(ActEdt, "DS> Secondary Evaluation: " & Level.ToString("0.00"), False)
                  Dim Evaluated As Boolean = False
                  Dim ConLst As List(Of List(Of Point3d)) = Surfaces.Contours(SurInf.SurNam, Level)
                  If ConLst.Count > 0 Then
                    For Each ConLoc As List(Of Point3d) In ConLst
                      If SupExtPoint3d.IsClosed(ConLoc) = True Then
                        If SupExtPoint3d.Encloses(ConLoc, PndPnt) = True Then
                          HghCon = New List(Of Point3d)(ConLoc.ToArray)
                          LstLvl = Level
                        End If
                      End If
                    Next
                  Else
                    Evaluated = True
                  End If
                  If Evaluated Then Exit For
                Next
                EchoString(ActEdt, "DS> Secondary Evaluation Complete", True)
                ' Closed primary contours lying inside the final contour are kept as well, and the
                ' final contour is added last.
                If HghCon.Count > 0 Then
                  For Each SudLst As List(Of Point3d) In SudCon
                    If SupExtPoint3d.IsClosed(SudLst) = True Then
                      If SupExtPoint3d.Encloses(HghCon, SudLst) = True Then
                        ScmCon.Add(SudLst)
                      End If
                    End If
                  Next
                  ScmCon.Add(HghCon)
                End If
                If ScmCon.Count > 0 Then
                  Dim OidCol As New List(Of ObjectId)
                  For Each ConLoc As List(Of Point3d) In ScmCon
                    ' Each ring is closed within 1e-8 and made clockwise before it becomes a
                    ' closed polyline in color 1. Its id is collected for the group.
                    ConLoc = SupExtPoint3d.Closed(ConLoc, False, 0.00000001)
                    If SupExtPoint3d.Clockwise(ConLoc) = False Then ConLoc.Reverse()
                    Dim PltEnt As Polyline = SupExtBlockRec.AddPolylineX(SupExtEditor.ActSpc, ConLoc, Nothing)
                    PltEnt.Closed = True
                    OidCol.Add(PltEnt.ObjectId)
                    PltEnt.ColorIndex = 1
                    ' Only rings at exactly the final level are tested for spill. After optional
                    ' densifying with DenSty, Bisectors returns segments DstIns long. Segments
                    ' ending outside the ring take the surface elevation at their end, and those
                    ' with negative Slope are drawn as a line plus an arrow along their azimuth.
                    If ConLoc(0).Z.Equals(LstLvl) Then
                      Dim ClkWis As Boolean = Not SupExtPoint3d.Clockwise(ConLoc)
                      If DenSty.Equals(0) = False Then ConLoc = SupExtPoint3d.Densified(ConLoc, DenSty)
                      Dim SegLst As List(Of Segment) = SupExtPoint3d.Bisectors(ConLoc, DstIns, ClkWis)
                      Dim RecExt As Extents3d = SupExtPoint3d.Extents(ConLoc)
                      For Each CurSeg As Segment In SegLst
                        If SupExtMath.PntInPoly(CurSeg.EndPnt, RecExt, ConLoc, False) = False Then
                          Dim ProElv As Double = Surfaces.ElevAtPoint(CurSeg.EndPnt, SurInf.SurNam)
                          SupExtPoint3d.SetElevAbsolute(CurSeg.EndPnt, ProElv)
                          If CurSeg.Slope < 0 Then
                            SupExtEditor.DrawLine(ActEdt, CurSeg.BegPnt, CurSeg.EndPnt, 7)
                            SupExtEditor.DrawArrow(ActEdt, CurSeg.EndPnt, SupExtMath.Azimuth(CurSeg.BegPnt, CurSeg.EndPnt), 2)
                          End If
                        End If
                      Next
                    End If
                  Next
                  ' The group is stored in the group dictionary under "DSCG_" plus NewGrp and
                  ' added to the transaction before the polyline ids are appended to it.
                  Dim GrpDic As DBDictionary = ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite)
                  Using NewGpd As New Group("Added: " & Now.ToString, True)
                    GrpDic.SetAt("DSCG_" & NewGrp, NewGpd)
                    ActTrn.AddNewlyCreatedDBObject(NewGpd, True)
                    SupExtGroup.AddObjectIds(NewGpd, OidCol.ToArray)
                  End Using
                  EchoString(ActEdt, vbLf & "DS> PolyContour Group: " & NewGrp, True)
                  EchoString(ActEdt, vbLf & "DS> Final Elevation: " & LstLvl.ToString("0.00"), True)
                End If
                EchoString(ActEdt, "DS> Total Processing Time ... " & Now.Subtract(TimSar).TotalSeconds.ToString("0.0000 Seconds"), True)
                DotNetSupp.GenSystem.DoEvents()
              End If
            Else
              EchoString(ActEdt, "DS> Error Selecting Surface !!!", True)
            End If
            ActTrn.Commit()
          End Using
        End If
        ' Any point picked at the first prompt ends the loop after this pass, even if the corner
        ' prompt was cancelled.
        EndCmd = True
      End If
    Loop
    ActEdt.Regen()
    ' The report dialog opens only when Report is on, and it receives the group key of this run.
    If RepOut = True Then
      Using GrpInf As New PlcVolumes
        GrpInf.UseGrp = NewGrp
        GrpInf.ShowDialog()
      End Using
    End If
  End Sub
  ''' <summary>
  ''' Splits a 3D solid's triangulated surface at an elevation into two new TIN surfaces. They are
  ''' named by a date-time key plus "-TOP" and "-BOT".
  ''' </summary>
  Public Sub SplitSolid()
    SetCommandHelp(ActEdt, "")
    Dim PmtEnt As New PromptEntityOptions(vbLf & "DS> Select Solid: ")
    PmtEnt.SetRejectMessage(vbLf & "DS> Selection Error !")
    PmtEnt.AddAllowedClass(GetType(Solid3d), True)
    Dim GetEnt As PromptEntityResult = ActEdt.GetEntity(PmtEnt)
    If GetEnt.Status <> PromptStatus.OK Then Return

    Dim GrpKey As String = DotNetSupp.GenDateTime.DateTimeKey(Nothing)
    Dim TopTri As New List(Of Triangle)
    Dim BotTri As New List(Of Triangle)
    Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
      Dim ActBlr As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
      Dim SolObj As Solid3d = GetEnt.ObjectId.GetObject(OpenMode.ForRead)
      Dim UsrPmt As New PromptDoubleOptions(vbCrLf & "DS> Split Elevation: ") With {.DefaultValue = SupExtExtents3d.Center(SolObj.GeometricExtents).Z}
      Dim UsrGet As PromptDoubleResult = ActEdt.GetDouble(UsrPmt)
      If UsrGet.Status = PromptStatus.OK Then
        Dim SolTri As List(Of Triangle) = SupExtSolid3d.ToTriangles(SolObj)
        ' With fewer than three triangles both lists stay empty, so no surface is made.
        If SolTri.Count >= 3 Then
          For Each TriObj As Triangle In SolTri
            ' Triangles wholly above the split go to the top list and triangles wholly below go to
            ' the bottom list. Triangles touching or crossing the split elevation go to neither.
            ' Example: with a split at 50, a triangle from 48 to 52 is dropped, and one from 50.1
            ' to 55 goes to the top.
            If TriObj.MinElev > UsrGet.Value Then
              TopTri.Add(TriObj)
            ElseIf TriObj.MaxElev < UsrGet.Value Then
              BotTri.Add(TriObj)
            End If
          Next
        End If
      End If
      If TopTri.Count > 0 AndAlso Surfaces.QuickMakeTin(TopTri, GrpKey & "-TOP") Then EchoString(ActEdt, "DS> Top Surface [" & GrpKey & "-TOP] Created", True)
      If BotTri.Count > 0 AndAlso Surfaces.QuickMakeTin(BotTri, GrpKey & "-BOT") Then EchoString(ActEdt, "DS> Bottom Surface [" & GrpKey & "-BOT] Created", True)
      ActTrn.Commit()
    End Using
  End Sub
  ''' <summary>
  ''' Samples a TIN surface onto a regular grid over a picked rectangle and saves it in the grid
  ''' format chosen in the save dialog. While the corners are picked, snap is on with the grid
  ''' interval as the snap unit; the previous snap settings are restored afterwards.
  ''' </summary>
  Public Sub TinToGrid()
    SetCommandHelp(ActEdt, "")
    Dim CmdKey As String = "SurTinGrd"
    Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
      Dim SurInf As SurfaceInfo = EditorSelect()
      ' Only surfaces whose SurTyp is "TIN" are accepted.
      If SurInf.ValRes AndAlso SurInf.SurTyp = "TIN" Then
        Dim GrdInt As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Grid Interval: ") With {.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("MapWorks", CmdKey, "GrdInt", 5.0)}
        Dim GetInt As PromptDoubleResult = ActEdt.GetDouble(GrdInt)
        If GetInt.Status = PromptStatus.OK Then
          DotNetSupp.GenRegistry.RegPutValue("MapWorks", CmdKey, "GrdInt", GetInt.Value)
          Dim SnpMod As Short = Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("SNAPMODE")
          Dim SnpLas As Point2d = Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("SNAPUNIT")
          Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("SNAPMODE", CShort(1))
          ' Snapping to the interval puts the rectangle corners on grid multiples. Example: with
          ' interval 5 and snap base 0,0, a corner picked near (102,48) lands at (100,50).
          Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("SNAPUNIT", New Point2d(GetInt.Value, GetInt.Value))
          If SnpMod = 0 Then EchoString(ActEdt, "DS> SnapMode Temporarily Turned On ...", True)
          Dim GetPt1 As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> First Corner:")
          Dim PntGet As PromptPointResult = ActEdt.GetPoint(GetPt1)
          If PntGet.Status = PromptStatus.OK Then
            Dim PntPmt As New PromptCornerOptions(vbCrLf & "DS> Other Corner:", PntGet.Value)
            Dim CorGet As PromptPointResult = ActEdt.GetCorner(PntPmt)
            If CorGet.Status = PromptStatus.OK Then
              Using DlgSav As New SaveFileDialog
                With DlgSav
                  .Filter = DotNetSupp.GenSystem.ExtFilters(GridSupport.GrdExportFilters)
                  .Title = "Select Text File"
                  If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Dim GrdFil As String = .FileName
                    Dim ExtPnt As New Extents3d
                    ExtPnt.AddPoint(PntGet.Value)
                    ExtPnt.AddPoint(CorGet.Value)
                    Dim StaTim As Date = Now
                    EchoString(ActEdt, "DS> Creating GridSurface File ... ", False)
                    DotNetSupp.GenSystem.DoEvents()
                    Surfaces.Activate(SurInf.SurNam)
                    Dim TriLst As List(Of Triangle) = Surfaces.GetTriangles(SurInf.SurNam)
                    ' Every surface triangle is applied to a grid that covers the rectangle at the
                    ' chosen interval.
                    Dim GrdSrf As New GridSurface(DotNetSupp.GenDateTime.DateTimeKey(Nothing), ExtPnt, GetInt.Value)
                    For Each TriInp As Triangle In TriLst
                      GrdSrf.ApplyTriangle(TriInp.PointA, TriInp.PointB, TriInp.PointC)
                    Next
                    ' The output option comes from the filter the user picked in the dialog, not
                    ' from the file extension.
                    Dim OutInt As Integer = GridSupport.GrdOutputOption(DotNetSupp.GenForms.FilterString(DlgSav))
                    GrdSrf.IsValid = True
                    GrdSrf.EchoOutput = False
                    GrdSrf.SaveFile(GrdFil, OutInt)
                    GrdSrf = Nothing
                    Surfaces.Deactivate()
                    EchoString(ActEdt, "DS> Creating GridSurface File ... " & Now.Subtract(StaTim).TotalSeconds.ToString("0.000 Seconds"), True)
                    DotNetSupp.GenSystem.DoEvents()
                  End If
                End With
              End Using
            End If
          End If
          Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("SNAPUNIT", SnpLas)
          Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("SNAPMODE", SnpMod)
        End If
      End If
      ActTrn.Commit()
    End Using
  End Sub
  ''' <summary>
  ''' Manages tags on linear objects, stored as extended data under a registered application. "BND"
  ''' tags boundaries as Exterior or Interior, and "BRK" tags breaklines as Hard or Soft. A keyword
  ''' loop assigns, reports, highlights or removes tags until eXit, Enter or Esc.
  ''' </summary>
  Public Sub TagFigures(ByVal PrcOpt As String)
    SetCommandHelp(ActEdt, "")

    Dim ExtLop As Boolean = False
    Dim RegName As String = ""
    Dim RegList As New List(Of String)

    Select Case PrcOpt
      Case "BND"
        RegName = "DSMW_BOUNDTAG"
        RegList.Add("Exterior")
        RegList.Add("Interior")
      Case "BRK"
        RegName = "DSMW_BREAKTAG"
        RegList.Add("Hard")
        RegList.Add("Soft")
    End Select

    Do Until ExtLop = True
      Dim OpnOpt As New PromptKeywordOptions(vbLf & "DS> Option ")
      OpnOpt.Keywords.Add("Assign")
      OpnOpt.Keywords.Add("Identify")
      OpnOpt.Keywords.Add("Highlight")
      OpnOpt.Keywords.Add("Remove")
      OpnOpt.Keywords.Add("eXit")
      ' Enter or Esc ends the loop, either through the eXit default or through the Else branch.
      OpnOpt.AllowNone = True
      OpnOpt.Keywords.Default = "eXit"
      Dim GetOpt As PromptResult = ActEdt.GetKeywords(OpnOpt)
      If GetOpt.Status = PromptStatus.OK OrElse GetOpt.Status = PromptStatus.Keyword Then
        Select Case GetOpt.StringResult.ToUpper
          Case "ASSIGN"
            Dim MthOpt As New PromptKeywordOptions(vbLf & "DS> Tag As ")
            MthOpt.Keywords.Add(RegList(0))
            MthOpt.Keywords.Add(RegList(1))
            MthOpt.Keywords.Default = RegList(0)
            Dim GetMth As PromptResult = ActEdt.GetKeywords(MthOpt)
            If GetMth.Status <> PromptStatus.OK AndAlso GetMth.Status <> PromptStatus.Keyword Then Continue Do
            Dim FilArg As New List(Of TypedValue)
            FilArg.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
            Dim Filter As New SelectionFilter(FilArg.ToArray)
            Dim SSet As PromptSelectionResult = ActEdt.GetSelection(Filter)
            If SSet.Status <> PromptStatus.OK Then Continue Do
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
              ' The application name must be registered before extended data can be attached under
              ' it.
              SupExtDatabase.RegAppAdd(ActDbs, RegName)
              Using RbfObj As New ResultBuffer()
                RbfObj.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, RegName))
                ' The tag is stored as a 16-bit integer one above its position in RegList, so the
                ' first label is 1 and the second is 2.
                RbfObj.Add(New TypedValue(DxfCode.ExtendedDataInteger16, RegList.IndexOf(GetMth.StringResult) + 1))
                For Each ObjId As ObjectId In SSet.Value.GetObjectIds
                  Dim CurEnt As Entity = ObjId.GetObject(OpenMode.ForWrite)
                  CurEnt.XData = RbfObj
                Next
              End Using
              ActTrn.Commit()
            End Using
          Case "IDENTIFY"
            Dim ObjPmt As New PromptEntityOptions(vbLf & "DS> Select Object:")
            ObjPmt.SetRejectMessage(vbLf & "DS> Selection Error !")
            Dim ObjGet As PromptEntityResult = ActEdt.GetEntity(ObjPmt)
            If ObjGet.Status <> PromptStatus.OK Then Continue Do
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
              Dim ObjEnt As Entity = ObjGet.ObjectId.GetObject(OpenMode.ForRead)
              If SupExtEntity.XdataNames(ObjEnt).Contains(RegName) Then
                ' Item 0 of the extended data is the application name and item 1 is the stored
                ' integer. RegList(BrkNum - 1) maps that integer back to its label.
                Dim XdtLst As Array = ObjEnt.GetXDataForApplication(RegName).AsArray
                Dim BrkSel As TypedValue = XdtLst(1)
                Dim BrkNum As Integer = BrkSel.Value
                EchoString(ActEdt, "DS> Object Tagged as " & RegList(BrkNum - 1) & " Breakline.", True)
              Else
                EchoString(ActEdt, "DS> Object Has No Tag Designation!", True)
              End If
              ActTrn.Commit()
            End Using
          Case "HIGHLIGHT"
            EchoString(ActEdt, "DS> Select Objects to Evaluate ...", True)
            Dim FilterList As New List(Of TypedValue)
            FilterList.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
            Dim Filter As New SelectionFilter(FilterList.ToArray)
            Dim SSet As PromptSelectionResult = ActEdt.GetSelection(Filter)
            If SSet.Status <> PromptStatus.OK Then Continue Do
            Dim Sumcou As Integer = 0
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
              For Each ObjId As ObjectId In SSet.Value.GetObjectIds
                Dim CurEnt As Entity = ObjId.GetObject(OpenMode.ForRead)
                If SupExtEntity.XdataNames(CurEnt).Contains(RegName) Then
                  ' Highlighting changes only the display. The count reports the tagged objects
                  ' among those selected.
                  CurEnt.Highlight()
                  Sumcou += 1
                End If
              Next
              ActTrn.Commit()
            End Using
            EchoString(ActEdt, "DS> " & RegName & " (" & Sumcou.ToString & ") of (" & SSet.Value.GetObjectIds.Length.ToString & ") Objects Highlighted", True)
          Case "REMOVE"
            EchoString(ActEdt, "DS> Select Objects to Remove Tags ...", True)
            Dim FilterList As New List(Of TypedValue)
            FilterList.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
            ' Filtering on the application name limits the selection to objects that carry this
            ' tag.
            FilterList.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, RegName))
            Dim Filter As New SelectionFilter(FilterList.ToArray)
            Dim SSet As PromptSelectionResult = ActEdt.GetSelection(Filter)
            If SSet.Status <> PromptStatus.OK Then Continue Do
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
              Using RbfObj As New ResultBuffer()
                ' Assigning extended data that holds only the application name removes that
                ' application's data from the object.
                RbfObj.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, RegName))
                For Each ObjId As ObjectId In SSet.Value.GetObjectIds
                  Dim CurEnt As Entity = ObjId.GetObject(OpenMode.ForWrite)
                  CurEnt.XData = RbfObj
                Next
              End Using
              ActTrn.Commit()
            End Using
          Case "EXIT"
            ExtLop = True
        End Select
      Else
        ExtLop = True
      End If
    Loop
  End Sub
End Module
