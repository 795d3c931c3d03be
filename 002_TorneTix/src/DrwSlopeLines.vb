' Draws lines between two curves the user picks, placing one at each distance along the primary
' curve, and can also alternate their lengths, place slope-arrow blocks and group the results.
' PriSel_Click and SecSel_Click store the two curve ids in PriOid and SecOid, and Accept_Click
' reads them. Accept_Click builds a sorted station list, finds where a crossing line at each
' station meets the secondary curve, and adds every entity in one transaction. MainForm_Load
' restores the settings from the registry and MainForm_FormClosing saves them.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.OpenMode
Imports Autodesk.AutoCAD.DatabaseServices.Intersect
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp.GenDateTime
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenInteger
Imports DotNetSupp.GenRegistry

Public Class DrwSlopeLines
  ''' <summary>
  ''' Both ids stay null until a pick succeeds, and Accept_Click refuses to run while either fails
  ''' IsValid.
  ''' </summary>
  Private PriOid, SecOid As ObjectId
  ''' <summary>
  ''' Serves as the registry subkey for the saved settings and as the help topic key.
  ''' </summary>
  Private ObjKey As String = "DrwSlpLin"
  Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
    If PriOid.IsValid Then
      If SecOid.IsValid Then
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
          Dim BlkTbl As BlockTable = SupExtDatabase.ActDbs.BlockTableId.GetObject(ForRead)
          Dim BlkTblRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, ForWrite)
          Dim PerMinor As Double = CType(IntPer.Value, Double) / 100
          Dim LayOid As ObjectId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, DrwLay.Text, -1)
          Dim Stations As New List(Of Double)
          ' Only the end station depends on this option, because the stepped loop below already
          ' starts at BegSta. For example, Beg 0, End 45 and spacing 20 give 0, 20, 40 from the
          ' loop, and 45 is added only here, so the sorted list becomes 0, 20, 40, 45.
          If BegEnd.Checked Then 'Add the Beginning and Ending Stations 
            Stations.Add(DotNetSupp.GenStrings.ToDouble(BegSta.Text))
            Stations.Add(DotNetSupp.GenStrings.ToDouble(EndSta.Text))
          End If
          For Sta As Double = DotNetSupp.GenStrings.ToDouble(BegSta.Text) To DotNetSupp.GenStrings.ToDouble(EndSta.Text) Step DotNetSupp.GenStrings.ToDouble(LinSpc.Text) 'Populate Stations List with Dimension Points
            ' Contains uses exact Double equality, so this only skips stations that match BegSta
            ' or EndSta exactly.
            If Stations.Contains(Sta) = False Then Stations.Add(Sta)
          Next
          If Stations.Count > 0 Then
            Stations.Sort()
            Dim Cnt As Integer = 0
            Dim GrpIds As New List(Of ObjectId)
            Dim PriCur As Curve = PriOid.GetObject(ForRead)
            ' Both curves are intersected as flattened copies, and the hits are mapped back to the
            ' original curves further down.
            Dim PriLin As Curve = SupExtCurve.Flattened(PriCur)
            Dim SecCur As Curve = SecOid.GetObject(ForRead)
            Dim SecLin As Curve = SupExtCurve.Flattened(SecCur)
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", Stations.Count)
            Dim Sta As Double
            For Each Sta In Stations
              Dim PriPt1 As Point3d = SupExtCurve.PointAtDist(PriLin, Sta, False)
              Dim PriPt2 As Point3d
              ' There is no point before distance zero, so the trailing point is built from the
              ' point 0.1 ahead, turned back through PriPt1.
              If Sta = 0 Then
                Dim PriPt3 As Point3d = SupExtCurve.PointAtDist(PriLin, Sta + 0.1, False)
                PriPt2 = SupExtMath.PntPolar(PriPt1, SupExtMath.Azimuth(PriPt3, PriPt1), 0.2, Double.MinValue)
              Else
                PriPt2 = SupExtCurve.PointAtDist(PriLin, Sta - 0.1, False)
              End If
              ' PriPt1 and PriPt2 give the local direction of the primary curve, and the probe
              ' line is built from points at this azimuth plus 90 and plus 270, each at the MaxLen
              ' distance.
              Dim LinAzi As Double = SupExtMath.Azimuth(PriPt1, PriPt2)
              Dim ModInt As New Point3dCollection
              Dim ModPt1 As Point3d = SupExtMath.PntPolar(PriPt1, LinAzi + 90, DotNetSupp.GenStrings.ToDouble(MaxLen.Text), 0)
              Dim ModPt2 As Point3d = SupExtMath.PntPolar(PriPt1, LinAzi + 270, DotNetSupp.GenStrings.ToDouble(MaxLen.Text), 0)
              Dim ModLin As New Line(ModPt1, ModPt2)  'Modified Project Line
              SecLin.IntersectWith(ModLin, OnBothOperands, ModInt, IntPtr.Zero, IntPtr.Zero)
              ' A station gets a line only when the probe meets the secondary curve exactly once,
              ' and a skipped station does not advance Cnt.
              If ModInt.Count = 1 Then 'Found most 1 intersect
                Dim PtInt As Point3d = ModInt.Item(0)
                ' A parameter found on a flattened copy selects the point on the original curve,
                ' so the line's endpoints and their Z values come from the original curves.
                Dim PtPri As Point3d = PriCur.GetPointAtParameter(PriLin.GetParameterAtPoint(PriPt1))
                Dim PtSec As Point3d = SecCur.GetPointAtParameter(SecLin.GetParameterAtPoint(PtInt))
                ' Cnt counts only the lines actually drawn, so the 2nd, 4th and later lines are
                ' pulled toward the primary point by PerMinor. For example, IntPer 50 gives 0.5.
                If TypEmb.Checked And DotNetSupp.GenInteger.IsOdd(Cnt) Then
                  PtSec = SupExtPoint3d.PartWayTo(PtPri, PtSec, PerMinor)
                End If
                Using NewLin As New Line(PtPri, PtSec)
                  NewLin.SetDatabaseDefaults()
                  NewLin.LayerId = LayOid
                  ' Colour index 256 is ByLayer, so the line takes its colour from LayOid.
                  NewLin.ColorIndex = 256
                  BlkTblRec.AppendEntity(NewLin)
                  Trans.AddNewlyCreatedDBObject(NewLin, True)
                  GrpIds.Add(NewLin.ObjectId)
                End Using
                If TypSlp.Checked Then
                  ' This skips the arrow step only when both block names are empty, and IsValid
                  ' below then checks the name for the actual direction.
                  If SlpPos.Text.Length + SlpNeg.Text.Length > 0 Then
                    Dim SlpBlk As String = ""
                    Dim BlkPnt As Point3d = Nothing
                    Dim ScaDat As Double = 1
                    Dim BlkRot As Double = 0
                    If SclFac.Text.ToUpper.EndsWith("X") Then '=> Multiplier Entered
                      ScaDat = SupExtMath.Distance(PtPri, PtSec, False) * DotNetSupp.GenStrings.ToDouble(SclFac.Text.ToUpper.Replace("X", ""))
                    Else
                      ScaDat = DotNetSupp.GenStrings.ToDouble(SclFac.Text)
                    End If
                    ' When the secondary end is higher, the positive block goes at that end,
                    ' turned toward the primary point. Equal Z values fall through to the negative
                    ' block placed at the primary end.
                    If PtSec.Z > PtPri.Z Then
                      SlpBlk = SlpPos.Text
                      BlkPnt = PtSec
                      BlkRot = SupExtMath.AngleMath(PtSec, PtPri)
                    Else
                      SlpBlk = SlpNeg.Text
                      BlkPnt = PtPri
                      BlkRot = SupExtMath.AngleMath(PtPri, PtSec)
                    End If
                    If IsValid(SlpBlk) Then
                      Dim BlkRec As BlockTableRecord = BlkTbl(SlpBlk).GetObject(ForRead, False)
                      Using NewArw As New BlockReference(BlkPnt, BlkTbl(SlpBlk))
                        NewArw.SetDatabaseDefaults()
                        NewArw.ScaleFactors = New Scale3d(ScaDat, ScaDat, ScaDat)
                        NewArw.LayerId = LayOid
                        NewArw.ColorIndex = 256
                        NewArw.Rotation = BlkRot
                        BlkTblRec.AppendEntity(NewArw)
                        Trans.AddNewlyCreatedDBObject(NewArw, True)
                        GrpIds.Add(NewArw.ObjectId)
                      End Using
                    End If
                  End If
                End If
                Cnt += 1
              End If
              ' The probe line and both flattened copies are never added to the database, so they
              ' are disposed here by hand.
              ModLin.Dispose()
              SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            Next
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            PriLin.Dispose()
            SecLin.Dispose()
            If GrpGeo.Checked Then
              If GrpIds.Count > 0 Then
                Dim GrpKey As String = DateTimeKey(Nothing)
                Dim GrpDct As DBDictionary = SupExtDatabase.ActDbs.GroupDictionaryId.GetObject(ForWrite)
                ' The key comes from DateTimeKey, and if a group with that key already exists, no
                ' new group is made and the new entities stay ungrouped.
                If GrpDct.Contains(GrpKey) Then
                Else
                  Dim NewGrp As New Group("Added by MapWorks Slope Lines", True)
                  GrpDct.SetAt(GrpKey, NewGrp)
                  Trans.AddNewlyCreatedDBObject(NewGrp, True)
                  NewGrp.Append(SupExtObjectId.ToCollection(GrpIds))
                End If
              End If
            End If
          End If
          ' The commit covers every line, block and group, and the form closes only after it.
          Trans.Commit()
        End Using
        Me.Close()
      Else
        MsgBox("No Secondary Object Selected", MsgBoxStyle.Exclamation, Me.Text)
      End If
    Else
      MsgBox("No Primary Object Selected", MsgBoxStyle.Exclamation, Me.Text)
    End If
  End Sub
  Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
    Me.Close()
  End Sub
  Private Sub HelpShow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpShow.Click
    SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
  End Sub
  ''' <summary>
  ''' Runs on every close, including Cancel, so the values from an abandoned session are kept too.
  ''' </summary>
  Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    RegPutValue("MapWorks", ObjKey, "DrwLay", DrwLay.Text)
    RegPutValue("MapWorks", ObjKey, "LinSpc", LinSpc.Text)
    RegPutValue("MapWorks", ObjKey, "MaxLen", MaxLen.Text)
    RegPutValue("MapWorks", ObjKey, "SlpPos", SlpPos.Text)
    RegPutValue("MapWorks", ObjKey, "SlpNeg", SlpNeg.Text)
    RegPutValue("MapWorks", ObjKey, "SclFac", SclFac.Text)
    RegPutValue("MapWorks", ObjKey, "BegEnd", BegEnd.Checked)
    RegPutValue("MapWorks", ObjKey, "GrpGeo", GrpGeo.Checked)
    RegPutValue("MapWorks", ObjKey, "TypEmb", TypEmb.Checked)
    ' IntPer is stored under the name IntLen, and MainForm_Load reads the same name, so the two
    ' must be changed together.
    RegPutValue("MapWorks", ObjKey, "IntLen", IntPer.Value)
    RegPutValue("MapWorks", ObjKey, "TypSlp", TypSlp.Checked)
  End Sub
  Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    ' SetDark is applied only when the editor reports a dark theme.
    If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then Call SetDark(Me, AppSupport.AppUseBlu)
    If System.Diagnostics.Debugger.IsAttached = False Then
      Me.Text = "MapWorks " & Me.Text
    End If
    DrwLay.Text = RegGetValue("MapWorks", ObjKey, "DrwLay", "SlopeLines")
    LinSpc.Text = RegGetValue("MapWorks", ObjKey, "LinSpc", "20.0")
    MaxLen.Text = RegGetValue("MapWorks", ObjKey, "MaxLen", "100.00")
    SclFac.Text = RegGetValue("MapWorks", ObjKey, "SclFac", "1.00")
    BegEnd.Checked = RegGetValue("MapWorks", ObjKey, "BegEnd", True)
    GrpGeo.Checked = RegGetValue("MapWorks", ObjKey, "GrpGeo", True)
    ' Setting TypEmb or TypSlp here raises TypeOptionChanged whenever the value differs from the
    ' current one, which sets the dependent controls.
    TypEmb.Checked = RegGetValue("MapWorks", ObjKey, "TypEmb", True)
    IntPer.Value = RegGetValue("MapWorks", ObjKey, "IntLen", 50.0)
    TypSlp.Checked = RegGetValue("MapWorks", ObjKey, "TypSlp", False)
    ' The block names are held back until the combo lists are filled, so a saved name is restored
    ' only if that block exists in this drawing.
    Dim SlpPosVal As String = RegGetValue("MapWorks", ObjKey, "SlpPos", "")
    Dim SlpNegVal As String = RegGetValue("MapWorks", ObjKey, "SlpNeg", "")
    Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      'Fill Layers
      DrwLay.Items.AddRange(SupExtDatabase.LayerList(SupExtDatabase.ActDbs, False).ToArray)
      'Fill Arrow Blocks
      SlpNeg.Items.AddRange(SupExtDatabase.BlockList(SupExtDatabase.ActDbs, False, False).ToArray)
      SlpPos.Items.AddRange(SupExtDatabase.BlockList(SupExtDatabase.ActDbs, False, False).ToArray)
      Trans.Commit()
    End Using
    If SlpNeg.Items.Contains(SlpNegVal) Then SlpNeg.Text = SlpNegVal
    If SlpPos.Items.Contains(SlpPosVal) Then SlpPos.Text = SlpPosVal
  End Sub
  Private Sub PikLen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PikLen.Click
    Dim PtOpt As New PromptDistanceOptions(vbCrLf & "DS> Maximum Distance:")
    Dim PtRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(PtOpt)
    If PtRes.Status = PromptStatus.OK Then
      ' The picked distance is written with two decimals and parsed again in Accept_Click.
      MaxLen.Text = PtRes.Value.ToString("0.00")
    End If
  End Sub
  Private Sub PikSpc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PikSpc.Click
    Dim PtOpt As New PromptDistanceOptions(vbCrLf & "DS> Spacing Distance:")
    Dim PtRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(PtOpt)
    If PtRes.Status = PromptStatus.OK Then
      LinSpc.Text = PtRes.Value.ToString("0.00")
    End If
  End Sub
  Private Sub PriSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PriSel.Click
    ' The form is hidden during the pick and shown again afterwards, even when the pick is
    ' cancelled.
    SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
    Dim PriOpt As New PromptEntityOptions(vbLf & "DS> Primary Object:")
    PriOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
    ' Any Curve subclass is accepted, which the casts to Curve below and in Accept_Click rely on.
    PriOpt.AddAllowedClass(GetType(Curve), False)
    Dim PriSel As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(PriOpt)
    If PriSel.Status = PromptStatus.OK Then
      PriOid = PriSel.ObjectId
      Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        Dim PriEnt As Entity = PriOid.GetObject(ForRead)
        Dim PriCur As Curve = PriEnt
        ' The length of the whole curve becomes the end station, while BegSta keeps whatever value
        ' it already had.
        Dim EndDst As Double = PriCur.GetDistanceAtParameter(PriCur.EndParam)
        PriTyp.Text = SplitLast(PriEnt.GetType.ToString, "") & " (" & PriOid.Handle.ToString & ")"
        EndSta.Text = EndDst.ToString("0.00")
        Trans.Commit()
      End Using
    End If
    SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
  End Sub
  Private Sub SecSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecSel.Click
    SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
    Dim SecOpt As New PromptEntityOptions(vbLf & "DS> Secondary Object:")
    SecOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
    SecOpt.AddAllowedClass(GetType(Curve), False)
    Dim SecSel As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(SecOpt)
    If SecSel.Status = PromptStatus.OK Then
      ' Picking the secondary curve only updates SecOid and its label and leaves the station
      ' fields unchanged.
      SecOid = SecSel.ObjectId
      Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        Dim SecEnt As Entity = SecOid.GetObject(ForRead)
        SecTyp.Text = SplitLast(SecEnt.GetType.ToString, "") & " (" & SecOid.Handle.ToString & ")"
        Trans.Commit()
      End Using
    End If
    SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
  End Sub
  ''' <summary>
  ''' Both checkboxes share this handler, so each time it runs it enables the percent controls from
  ''' TypEmb and the arrow and scale controls from TypSlp.
  ''' </summary>
  Private Sub TypeOptionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TypEmb.CheckedChanged, TypSlp.CheckedChanged
    LblInt.Enabled = TypEmb.Checked
    IntPer.Enabled = TypEmb.Checked
    LblPos.Enabled = TypSlp.Checked
    SlpPos.Enabled = TypSlp.Checked
    LblNeg.Enabled = TypSlp.Checked
    SlpNeg.Enabled = TypSlp.Checked
    LblScl.Enabled = TypSlp.Checked
    SclFac.Enabled = TypSlp.Checked
  End Sub
End Class
