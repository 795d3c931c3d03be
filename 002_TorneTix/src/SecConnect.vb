' Builds 3D cross-section polylines along a chosen alignment from a group of survey points.
' Accept_Click does the work in three steps. First, if DelOld is checked, it erases section
' polylines already tagged with the same series name. Next, it projects every survey point onto
' the alignment and keeps the stations of points lying near the centerline. Finally, at each
' station it joins the points lying roughly square to the alignment into one polyline, ordered by
' signed offset. Points used by one section are removed from SvyPts, so later stations cannot
' reuse them. The group and alignment lists fill SvyPts and AliInf, and the tolerance fields are
' saved to the registry on close and restored on load.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Imports DotNetSupp
Public Class SecConnect
  ''' <summary>
  ''' Filled from the alignment list in Accept_Click and from a pick in AliPik_Click; Accept_Click
  ''' always re-reads it from the list text before use.
  ''' </summary>
  Private AliInf As New Alignments.AlignInfo
  ''' <summary>
  ''' Replaced whenever a group is chosen, and consumed during Accept_Click as points are assigned
  ''' to sections.
  ''' </summary>
  Private SvyPts As New List(Of SurveyPoint)
  Private StaFmt As String = MapDefault.AliStaFmt
  ''' <summary>
  ''' Registry sub-key for the saved settings, and also the help topic passed to ShowHelp.
  ''' </summary>
  Private ObjKey As String = "SecConPts"

  Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
    If SerNam.Text.Length > 0 Then
      If SvyPts.Count > 0 Then
        Dim Trans As Transaction = ActDbs.TransactionManager.StartTransaction
        Using Trans
          Dim BlkTbl As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
          ' Commit only happens when this yields a valid horizontal alignment; otherwise the
          ' transaction is disposed uncommitted, but the form still closes.
          AliInf = GetInfo(AliLst.Text)
          If AliInf.HorOid.IsValid Then
            If DelOld.Checked = True Then
              ' The selection filter matches on the xdata application name (DXF 1001), so the
              ' search only runs once that application has been registered.
              If HasAppId(ActDbs, "DSMW_SECSRC") Then
                Dim Fltr As SelectionFilter
                Dim PickTypes As New List(Of TypedValue)
                With PickTypes
                  .Add(New TypedValue(1001, "DSMW_SECSRC"))
                End With
                Fltr = New SelectionFilter(PickTypes.ToArray)
                Dim Ress As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(PickTypes.ToArray))

                If Not Ress.Value Is Nothing Then
                  For Each Oid As ObjectId In Ress.Value.GetObjectIds
                    Dim Ent As Entity = Oid.GetObject(OpenMode.ForRead)
                    Dim Sif As ComSections.SectionInfo = ComSections.GetSectionInfo(Ent, False)
                    ' Only sections of the same series are erased, compared case-insensitively, so
                    ' other series along the same alignment survive.
                    If Sif.SerNam.ToUpper = SerNam.Text.ToUpper Then
                      ObjectErase(ActDbs, Oid)
                    End If
                  Next
                End If
              End If

            End If

            ' Despite its name, this list holds stations, not offsets.
            Dim OffLst As New List(Of Double)
            Dim CenDbl As Double = GenStrings.ToDouble(CenTol.Text)
            For Each Svp As SurveyPoint In SvyPts
              Dim Sta As Double
              Dim Off As Double
              If Alignments.StationOffset(AliInf.HorOid, Svp.Northing, Svp.Easting, Sta, Off) Then
                ' Only points within CenTol of the centerline define section stations, rounded to
                ' two decimals; e.g. a point at station 123.456 with offset 0.3 and CenTol 0.5
                ' yields 123.46.
                If Math.Abs(Off) <= CenDbl Then
                  OffLst.Add(GenDouble.RoundTo(Sta, 2))
                End If
              End If
            Next
            If OffLst.Count > 0 Then
              ' Ascending order makes sections get built, and claim their points, in station
              ' order.
              OffLst.Sort()
              ' The application must be registered before SetSectionInfo writes xdata with it.
              RegAppAdd(ActDbs, "DSMW_SECSRC")
              Dim SecIds As New List(Of ObjectId)
              ProgressInit(ActEdt, "Building: ", OffLst.Count)
              Dim CurOff As Double = 0.0
              Dim PrvAng As Double = 0.0
              Dim BegSta As Double = 0.0
              Dim CurPnt As Point3d = Point3d.Origin
              Dim PrvPnt As Point3d = Point3d.Origin
              Dim AngCal As Double = 0.0
              Dim StaLen As Double = 0.0
              Dim LinCur As Polyline = GetPolyLine(AliInf.HorOid)
              Dim CurCur As Curve = LinCur
              For Each CurOff In OffLst
                ' Converts the station into a distance along the polyline; e.g. station 150 on an
                ' alignment beginning at 100 gives 50.
                BegSta = CurOff - AliInf.BegSta
                CurPnt = PointAtDist(CurCur, BegSta, True)
                ' At distance zero there is nothing behind to sample. So a point 0.1 ahead is
                ' taken, and its azimuth back through the start is used to place PrvPnt 0.2
                ' behind, matching the other branch.
                If BegSta = 0.0 Then
                  StaLen = BegSta + 0.1
                  PrvPnt = PointAtDist(CurCur, StaLen, True)
                  AngCal = Azimuth(PrvPnt, CurPnt)
                  PrvPnt = PntPolar(CurPnt, AngCal, 0.2, Double.MinValue)
                Else
                  ' Elsewhere, a point 0.1 back along the curve gives the backward direction used
                  ' for the perpendicular test.
                  StaLen = BegSta - 0.1
                  PrvPnt = PointAtDist(CurCur, StaLen, True)
                End If
                PrvAng = Azimuth(CurPnt, PrvPnt)
                Dim OffLen As New SortedDictionary(Of Double, Point3d)
                Dim SvpSet As New List(Of SurveyPoint)
                For Each Svp As SurveyPoint In SvyPts
                  Dim LinPnt As Point3d = Svp.Location
                  ' Angle at the station point between the backward direction and the survey
                  ' point; about 90 or 270 means the point lies square to the alignment on one
                  ' side or the other.
                  Dim SvpAng As Double = Angle3P(CurPnt, PrvPnt, LinPnt, True)
                  Dim SvpLen As Double = Distance(CurPnt, LinPnt, False)
                  ' A point within CenTol of the station point becomes the zero-offset vertex;
                  ' only the first such point is kept.
                  If SvpLen < GenStrings.ToDouble(CenTol.Text) Then
                    If Not OffLen.ContainsKey(0.0) Then
                      OffLen.Add(0.0, LinPnt)
                      SvpSet.Add(Svp)
                    End If
                  ElseIf GenDouble.FuzzEqual(SvpAng, 90.0, GenStrings.ToDouble(DefTol.Text)) Then
                    ' The 90-degree side is limited by MaxLft and keyed by negative distance, so
                    ' it sorts before the centre vertex. A second point at exactly the same
                    ' distance on that side is dropped.
                    If SvpLen <= GenStrings.ToDouble(MaxLft.Text) AndAlso Not OffLen.ContainsKey(-SvpLen) Then
                      OffLen.Add(-SvpLen, LinPnt)
                      SvpSet.Add(Svp)
                    End If
                  ElseIf GenDouble.FuzzEqual(SvpAng, 270.0, GenStrings.ToDouble(DefTol.Text)) Then
                    ' The 270-degree side is limited by MaxRgt and keyed by positive distance.
                    If SvpLen <= GenStrings.ToDouble(MaxRgt.Text) AndAlso Not OffLen.ContainsKey(+SvpLen) Then
                      OffLen.Add(+SvpLen, LinPnt)
                      SvpSet.Add(Svp)
                    End If
                  End If
                Next
                ' Removal happens after the scan because SvyPts is being enumerated above.
                For Each Svp As SurveyPoint In SvpSet
                  SvyPts.Remove(Svp)
                Next

                ' A section needs at least two vertices to form a polyline.
                If OffLen.Count > 1 Then
                  Dim TmpPnts As New List(Of Point3d)
                  Dim LstFst As Double = Double.MaxValue
                  Dim LstEnd As Double = Double.MinValue
                  For Each KvpPnt As KeyValuePair(Of Double, Point3d) In OffLen
                    LstFst = Math.Min(LstFst, KvpPnt.Key)
                    LstEnd = Math.Max(LstEnd, KvpPnt.Key)
                    ' SortedDictionary enumerates by ascending key, so vertices run from the far
                    ' 90-degree point through the centre to the far 270-degree point.
                    TmpPnts.Add(KvpPnt.Value)
                  Next
                  If TmpPnts.Count > 1 Then
                    Dim NewPoly As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(TmpPnts), False)
                    NewPoly.SetDatabaseDefaults()
                    NewPoly.LayerId = LayerAdd(ActDbs, DrwLay.Text, -1)
                    ' 256 is ByLayer, so the polyline takes its colour from the chosen layer.
                    NewPoly.ColorIndex = 256
                    Dim Sif As New ComSections.SectionInfo
                    Sif.AliOid = AliInf.HorOid
                    Sif.SerNam = SerNam.Text
                    ' The xdata links the polyline to its alignment and series. Later runs use it
                    ' to find and erase the polyline, and SerPik_Click reads the series name from
                    ' it.
                    ComSections.SetSectionInfo(NewPoly, Sif)
                    BlkTbl.AppendEntity(NewPoly)
                    Trans.AddNewlyCreatedDBObject(NewPoly, True)
                  End If
                End If
                ProgressBump(ActEdt)
              Next
              ProgressStop(ActEdt)
            End If
            ' The temporary group from GrpTmp_Click is removed once its points have been used.
            If GrpLst.Items.Contains("TempPointGroup") Then GroupDelete("TempPointGroup")
            Trans.Commit()
          End If
        End Using
        Me.Close()
      Else
        MsgBox("No Survey Points Found", MsgBoxStyle.Exclamation, Me.Text)
      End If
    Else
      MsgBox("Series Name is Blank", MsgBoxStyle.Exclamation, Me.Text)
    End If
  End Sub

  Private Sub AliLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliLst.SelectedIndexChanged
    ' Proposes a default series name derived from the selected alignment.
    SerNam.Text = AliLst.Text & "-Sections"
  End Sub

  Private Sub AliPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliPik.Click
    Dim Peo As New PromptEntityOptions(vbLf & "DS> Select Alignment: ")
    Peo.SetRejectMessage(vbLf & "DS> Selection Error !")
    Dim Per As PromptEntityResult = ActEdt.GetEntity(Peo)
    If Per.Status = PromptStatus.OK Then
      Dim AliOid As ObjectId = Per.ObjectId
      Dim LinTrn As Transaction = ActDbs.TransactionManager.StartTransaction
      Using LinTrn
        ' Looks the alignment up by the picked object, and the name is then echoed with its start
        ' and end stations.
        AliInf = GetInfo(AliOid)
        If AliInf.HorOid.IsValid Then
          AliLst.Text = AliInf.AliNam
          EchoString(ActEdt, "DS> Alignment: " & AliInf.AliNam & " (" & AliInf.BegSta.ToString("0.00") & " > " & AliInf.EndSta.ToString("0.00") & ")", True)
        End If
      End Using
    End If
  End Sub

  Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
    Me.Close()
  End Sub

  Private Sub GrpLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrpLst.SelectedIndexChanged
    Dim GroTrn As Transaction = ActDbs.TransactionManager.StartTransaction
    Using GroTrn
      ' Replaces the working point list, discarding any points removed by an earlier build.
      SvyPts = GetGroup(GrpLst.Text)
      GroTrn.Commit()
    End Using
  End Sub

  Private Sub GrpTmp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrpTmp.Click
    ' The form is hidden so the user can work in the drawing while the temporary group is made.
    FormHide(ActEdt, Me, False)
    Dim GrpTrn As Transaction = ActDbs.TransactionManager.StartTransaction
    Using GrpTrn
      If GroupMakeTemp() Then
        ' CheckAdd is used so that repeated use does not list the temporary group twice.
        GenForms.CheckAdd(GrpLst, "TempPointGroup")
        GrpLst.Text = "TempPointGroup"
      End If
      GrpTrn.Commit()
    End Using
    FormShow(ActEdt, Me, False)
  End Sub

  Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    ' Saved on every close, including Cancel, so the next session starts with the same values.
    GenRegistry.RegPutValue("MapWorks", ObjKey, "DrwLay", DrwLay.Text)
    GenRegistry.RegPutValue("MapWorks", ObjKey, "CenTol", CenTol.Text)
    GenRegistry.RegPutValue("MapWorks", ObjKey, "DefTol", DefTol.Text)
    GenRegistry.RegPutValue("MapWorks", ObjKey, "MaxLft", MaxLft.Text)
    GenRegistry.RegPutValue("MapWorks", ObjKey, "MaxRgt", MaxRgt.Text)
    GenRegistry.RegPutValue("MapWorks", ObjKey, "DelOld", DelOld.Checked)
  End Sub

  Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    If ActEdt.DarkTheme Then GenForms.SetDark(Me, AppUseBlu)
    If Not Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text
    DrwLay.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "DrwLay", "Sections")
    CenTol.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "CenTol", "0.5")
    DefTol.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "DefTol", "1.0")
    MaxLft.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "MaxLft", "50.0")
    MaxRgt.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "MaxRgt", "50.0")
    ' Defaults to erasing the old sections of the series when no saved value exists.
    DelOld.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "DelOld", True)

    Dim LinTrn As Transaction = ActDbs.TransactionManager.StartTransaction
    Using LinTrn
      DrwLay.Items.AddRange(LayerList(ActDbs, False).ToArray)
      Dim GrpNms As List(Of String) = GroupNames()
      GrpLst.Items.AddRange(GrpNms.ToArray)
      ' Selecting the first group fires GrpLst_SelectedIndexChanged, which loads SvyPts.
      If GrpLst.Items.Count > 0 Then GrpLst.SelectedIndex = 0
      Dim AliNms As List(Of String) = Alignments.GetList()
      If AliNms.Count > 0 Then
        AliLst.Items.AddRange(AliNms.ToArray)
        AliLst.SelectedIndex = 0
      Else
        ' Without any alignment there is nothing to build against, so Accept is disabled.
        Accept.Enabled = False
      End If
    End Using
  End Sub

  Private Sub MaxLfp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaxLfp.Click
    Dim ValRes As PromptDoubleResult
    Dim ValOpt As New PromptDistanceOptions(vbCrLf & "Maximum Left:")
    ' The prompt rejects zero and negative distances, keeping the maximum-distance tests
    ' meaningful.
    ValOpt.AllowZero = False : ValOpt.AllowNegative = False
    ValRes = ActEdt.GetDistance(ValOpt)
    If ValRes.Status = PromptStatus.OK Then MaxLft.Text = ValRes.Value.ToString("0.00")
  End Sub

  Private Sub MaxRgp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaxRgp.Click
    Dim ValRes As PromptDoubleResult
    Dim ValOpt As New PromptDistanceOptions(vbCrLf & "Maximum Right:")
    ValOpt.AllowZero = False : ValOpt.AllowNegative = False
    ValRes = ActEdt.GetDistance(ValOpt)
    If ValRes.Status = PromptStatus.OK Then MaxRgt.Text = ValRes.Value.ToString("0.00")
  End Sub

  Private Sub SerPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SerPik.Click
    Dim Peo As New PromptEntityOptions(vbLf & "DS> Select Alignment: ")
    Peo.SetRejectMessage(vbLf & "DS> Selection Error !")
    Dim Per As PromptEntityResult = ActEdt.GetEntity(Peo)
    If Per.Status = PromptStatus.OK Then
      Dim SecOid As ObjectId = Per.ObjectId
      Dim LinTrn As Transaction = ActDbs.TransactionManager.StartTransaction
      Using LinTrn
        Dim Ent As Entity = SecOid.GetObject(OpenMode.ForRead)
        If XdataNames(Ent).Contains("DSMW_SECSRC") Then
          Dim XdaArr As Array = Ent.GetXDataForApplication("DSMW_SECSRC").AsArray
          ' The fourth value of the DSMW_SECSRC xdata is used as the series name, so new sections
          ' can join or replace an existing series.
          SerNam.Text = DirectCast(XdaArr(3), TypedValue).Value.ToString
        End If
      End Using
    End If
  End Sub

  Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
    ActEdt.ShowHelp(ObjKey)
  End Sub

End Class
