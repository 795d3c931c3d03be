' Designs a pad against a named surface from a closed polyline the user picks, then draws the
' result and can report volumes. Accept_Click turns the form's slope, spacing and unit settings
' into fields of the shared PadBuilder and runs its build steps inside a transaction. It can then
' hand the builder to a drag jig before DrawLines or DrawFaces writes entities to model space.
' Settings are saved to the registry on closing and reloaded on Load, where IsInit holds back the
' slope reset that a unit change would otherwise trigger.
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Public Class SurPadDesign
  ''' <summary>
  ''' Stays True until Load has restored every setting, so setting UseUni.Text from the registry
  ''' does not overwrite the restored slopes with unit defaults.
  ''' </summary>
  Private IsInit As Boolean = True
  Private ObjKey As String = "SurPadDes"
  ''' <summary>
  ''' One builder is shared by Accept_Click, the jig and DrawLines, which reads GetPadBase from it
  ''' again.
  ''' </summary>
  Private BldObj As New PadBuilder()

  Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
    ' A surface name is required; without one only a message box is shown and the form stays open.
    If GenStrings.IsValid(SurNam.Text) Then
      ' The form is hidden so the user can pick in the drawing editor.
      Call SupExtEditor.FormHide(ActEdt, Me, False)
      '-----------------------Pick Pad Object
      Dim ObjOpt As New PromptEntityOptions(vbLf & "DS> Pad Object:")
      ObjOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
      ' The True argument makes each class an exact match, so only these three polyline classes
      ' can be picked.
      ObjOpt.AddAllowedClass(GetType(Polyline), True)
      ObjOpt.AddAllowedClass(GetType(Polyline2d), True)
      ObjOpt.AddAllowedClass(GetType(Polyline3d), True)
      Dim ObjRet As PromptEntityResult = ActEdt.GetEntity(ObjOpt)
      If ObjRet.Status = PromptStatus.OK Then
        '---------------Set Build Parameters
        BldObj.AngSpc = GenStrings.ToDouble(AngSpc.Text)
        '------------------Slopes And Unit Type
        Select Case UseUni.Text
          ' Each unit is turned into a rise-per-run factor, so 45 degrees gives tan(45°) = 1.0,
          ' the same as 100 percent.
          Case "Degree"
            BldObj.CutFac = Math.Tan(GenMath.Deg2Rad(CutSlp.Text))
            BldObj.FilFac = Math.Tan(GenMath.Deg2Rad(FilSlp.Text))
          Case "Percent"
            ' Percent divides the text by 100, so 50 gives a factor of 0.5.
            BldObj.CutFac = CutSlp.Text / 100
            BldObj.FilFac = FilSlp.Text / 100
          Case "Ratio"
            Dim CutVal As List(Of String) = CutSlp.Text.Split(":").ToList
            ' Ratio divides the second number by the first, so "2:1" gives 1/2 = 0.5. Any other
            ' unit text leaves both factors as they were.
            BldObj.CutFac = CutVal(1) / CutVal(0)
            Dim FilVal As List(Of String) = FilSlp.Text.Split(":").ToList
            BldObj.FilFac = FilVal(1) / FilVal(0)
        End Select
        BldObj.LinSpc = GenStrings.ToDouble(LinSpc.Text)
        BldObj.VecLen = GenStrings.ToDouble(VecLen.Text)
        '----------------Set Build Surface
        BldObj.SurNam = SurNam.Text
        '-------------Build Pad
        Dim IsBld As Boolean = False
        Dim PadLst As New List(Of Point3d)
        Dim SurOid As ObjectId
        Dim LayOid As ObjectId
        '----------------------Start Db Trans
        Using DbsTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
          ' The pad is only read here; it is opened for write later in DrawLines, which erases it.
          Dim PadEnt As Entity = ObjRet.ObjectId.GetObject(OpenMode.ForRead)
          '-------------------Verify Obj Closed
          If SupExtEntity.IsClosed(PadEnt) Then
            PadLst = Vertex3dList.Points(TorneTix.GenFigures.GetData(PadEnt))
            '------------------------Add Surface Layers
            SurOid = SupExtDatabase.LayerAdd(ActDbs, SurNam.Text & "-FACES", -1)
            LayOid = PadEnt.LayerId
            '-----------------------Bld Edi Pln
            BldObj.Initialize(PadLst)
            BldObj.BuildVectors()
            BldObj.ProjectVectors()
            BldObj.BuildBoundary()
            IsBld = True
          Else
            SupExtEditor.EchoString(ActEdt, "DS> Selected Pad Object Is Not Closed !!!", True)
          End If
          ' The transaction commits on both branches, so the layer added above is kept whether or
          ' not the build ran.
          DbsTrn.Commit()
        End Using
        '---------------------------Interactive
        If IsBld Then
          Dim DrwLst As Boolean = False
          ' Outside interactive mode this first base list is drawn directly.
          Dim BasLst As List(Of Point3d) = BldObj.GetPadBase()
          If Not IntMod.Checked = True Then
            DrwLst = True
          Else
            Dim DrgObj As New SurPadDesJig
            DrgObj.CalVol = True
            DrgObj.SurNam = SurNam.Text
            DrgObj.DrwCol = GenStrings.ToInteger(DrgCol.Text)
            ' The jig starts from the pick point and works on the same builder, so the base is
            ' read again when the drag is accepted. If the drag is cancelled, nothing is drawn,
            ' but volumes are still echoed from the base taken before the drag.
            Dim DrgPrp As PromptResult = DrgObj.DragMe(ObjRet.PickedPoint, BldObj)
            If DrgPrp.Status = PromptStatus.OK Then
              BasLst = BldObj.GetPadBase()
              DrwLst = True
            End If
            SupExtEditor.SetStatus(ActEdt, "")
          End If
          If DrwLst Then
            ' Lines and finish faces exclude each other, and if neither box is checked no finish
            ' geometry is drawn.
            If DrwLin.Checked = True Then
              Dim VecLst As List(Of Segment) = BldObj.GetVectors()
              Dim BndLst As List(Of Point3d) = BldObj.GetBoundary
              DrawLines(BasLst, VecLst, BndLst, ObjRet.ObjectId)
            ElseIf DrwFac.Checked = True Then
              Dim FinFac As List(Of Triangle) = BldObj.GetFinishTri
              DrawFaces(FinFac, LayOid)
            End If
            ' DrwSur can only be checked when lines are off, because DrawOptionChange clears and
            ' disables it in that case.
            If DrwSur.Checked = True Then
              Dim GndFac As List(Of Triangle) = BldObj.GetGroundTri
              DrawFaces(GndFac, SurOid)
            End If
          End If
          '-------------Echo Volumes
          If CalVol.Checked And SupExtPoint3d.IsClosed(BasLst) Then
            Dim ResStr As String = vbCrLf
            Dim ResExt As Extents3d = SupExtPoint3d.Extents(BasLst)
            ResStr = ResStr & StrDup(30, "=") & vbCrLf
            ResStr = ResStr & "MinElv: " & ResExt.MinPoint.Z.ToString("0.0") & vbCrLf
            ResStr = ResStr & "MaxElv: " & ResExt.MaxPoint.Z.ToString("0.0")
            '-------------------Calc Volumes
            Dim VolLst As Dictionary(Of String, String) = BldObj.CalcVolumes()
            For Each ResKvp As KeyValuePair(Of String, String) In VolLst
              ResStr &= IIf(GenStrings.IsValid(ResStr), vbCrLf, "")
              ResStr &= ResKvp.Key & ": " & ResKvp.Value
            Next
            Call SupExtEditor.EchoString(ActEdt, ResStr, True)
          End If
        End If
      End If
      ' The form closes after any pick outcome, including a cancelled or rejected selection.
      Me.Close()
    Else
      MsgBox("No Surface Selected", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
    End If
  End Sub

  Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
    BldObj = Nothing
    Me.Close()
  End Sub

  ''' <summary>
  ''' Shared by both radio-style options and also called once from Load with Nothing arguments.
  ''' </summary>
  Private Sub DrawOptionChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrwFac.CheckedChanged, DrwLin.CheckedChanged
    If DrwLin.Checked Then
      DrwSur.Checked = False
      DrwSur.Enabled = False
    Else
      DrwSur.Enabled = True
    End If
  End Sub

  ''' <summary>
  ''' Every value is written under the same "MapWorks" key and names that Load reads back.
  ''' </summary>
  Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "VecLen", VecLen.Text)
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "LinSpc", LinSpc.Text)
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "AngSpc", AngSpc.Text)
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "CutSlp", CutSlp.Text)
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "FilSlp", FilSlp.Text)
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "UseUni", UseUni.Text)
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "DrwFac", DrwFac.Checked)
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "DrwLin", DrwLin.Checked)
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "DrwSur", DrwSur.Checked)
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "IntMod", IntMod.Checked)
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "CalVol", CalVol.Checked)
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "GrpRes", GrpRes.Checked)
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "DrgCol", DrgCol.Text)
  End Sub

  Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    If SupExtEditor.DarkTheme(ActEdt) Then GenForms.SetDark(Me, AppUseBlu)
    If Not Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text
    UseUni.Items.AddRange(New String() {"Degree", "Percent", "Ratio"})
    VecLen.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "VecLen", "50.0")
    LinSpc.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "LinSpc", "5.0")
    AngSpc.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "AngSpc", "10.0")
    CutSlp.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "CutSlp", "100.0")
    FilSlp.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "FilSlp", "100.0")
    UseUni.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "UseUni", "Percent")
    ' The defaults give lines drawn, faces and surface off, no interactive mode or volumes, and
    ' grouping on.
    DrwFac.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "DrwFac", False)
    DrwLin.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "DrwLin", True)
    DrwSur.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "DrwSur", False)
    IntMod.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "IntMod", False)
    CalVol.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "CalVol", False)
    GrpRes.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "GrpRes", True)
    '---------------------Colors
    For Idx As Integer = 1 To 255 Step 1
      DrgCol.Items.Add(Idx)
    Next
    DrgCol.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "DrgCol", "8")
    '----------------------Add Surface Names
    Using DbsTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
      ' Surface names come from a dictionary read inside a transaction. With no surfaces, Accept
      ' is disabled and no surface is chosen.
      SurNam.Items.AddRange(SupExtDictionary.KeyArray(Surfaces.GetNameDict()))
      If SurNam.Items.Count > 0 Then
        SurNam.Text = SurNam.Items.Item(0)
      Else
        Accept.Enabled = False
      End If
      '-------------------Surface Not Chosen, Check Dbs FileName
      If SurNam.Items.Count > 0 Then
        ' A surface named like the drawing file is preferred, so a drawing named "Site.dwg"
        ' selects surface "Site" if it exists, and otherwise the first surface is used.
        Dim ShtNam As String = IO.Path.GetFileNameWithoutExtension(ActDbs.Filename)
        If SurNam.Items.Contains(ShtNam) Then
          SurNam.Text = ShtNam
        Else
          SurNam.SelectedIndex = 0
        End If
      End If
    End Using
    ' Brings DrwSur's enabled state into line with the check boxes just restored.
    Call DrawOptionChange(Nothing, Nothing)
    IsInit = False
    Accept.Focus()
  End Sub

  Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
    SupExtEditor.ShowHelp(ActEdt, ObjKey)
  End Sub

  ''' <summary>
  ''' A new unit resets both slopes to the same 1:1 grade expressed in that unit, each giving a
  ''' factor of 1.0.
  ''' </summary>
  Private Sub UseUni_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseUni.SelectedIndexChanged
    If Not IsInit Then
      Select Case UseUni.Text
        Case "Degree"
          CutSlp.Text = "45.0"
          FilSlp.Text = "45.0"
        Case "Percent"
          CutSlp.Text = "100.0"
          FilSlp.Text = "100.0"
        Case "Ratio"
          CutSlp.Text = "1:1"
          FilSlp.Text = "1:1"
      End Select
    End If
  End Sub

  ''' <summary>
  ''' Draws the builder's base polyline, one two-point 3D polyline per vector and the boundary, each
  ''' taking its properties from the picked pad. The new objects can be grouped. When PadLst is not
  ''' Nothing, the original pad is erased and the base is drawn from BldObj.GetPadBase rather than
  ''' from PadLst.
  ''' </summary>
  Private Sub DrawLines(ByVal PadLst As List(Of Point3d), ByVal VecLst As List(Of Segment), ByVal BndLst As List(Of Point3d), ByVal PadOid As ObjectId)
    Dim AddLst As New List(Of ObjectId)
    ' The group is stored in the group dictionary under a key derived from the current date and
    ' time.
    Dim GrpKey As String = GenDateTime.DateTimeKey(Nothing)
    Using DbsTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
      Dim MspRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
      '-----------------------Get Original
      Dim PadFig As Entity = PadOid.GetObject(OpenMode.ForWrite)
      '-------------New Line Seq
      If PadLst IsNot Nothing Then
        Dim BasFig As Entity = SupExtPoint3d.ToPolyline(BldObj.GetPadBase)
        BasFig.SetPropertiesFrom(PadFig)
        MspRec.AppendEntity(BasFig)
        DbsTrn.AddNewlyCreatedDBObject(BasFig, True)
        AddLst.Add(BasFig.ObjectId)
      End If
      For Each VecObj As Segment In VecLst
        Dim PntLst As New List(Of Point3d)({VecObj.BegPnt, VecObj.EndPnt})
        Using NewPly As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(PntLst), False)
          NewPly.SetPropertiesFrom(PadFig)
          MspRec.AppendEntity(NewPly)
          DbsTrn.AddNewlyCreatedDBObject(NewPly, True)
          AddLst.Add(NewPly.ObjectId)
        End Using
      Next
      '------------Draw Boundary
      Using NewPly As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(BndLst), SupExtPoint3d.IsClosed(BndLst))
        NewPly.SetPropertiesFrom(PadFig)
        MspRec.AppendEntity(NewPly)
        DbsTrn.AddNewlyCreatedDBObject(NewPly, True)
        AddLst.Add(NewPly.ObjectId)
      End Using
      If GrpRes.Checked Then
        Dim GrpDic As DBDictionary = ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite)
        Dim NewGrp As New Group("Added: " & Format(Now, ""), True)
        GrpDic.SetAt(GrpKey, NewGrp)
        ActTrn.AddNewlyCreatedDBObject(NewGrp, True)
        NewGrp.Append(SupExtObjectId.ToCollection(AddLst))
      End If
      '-------------Erase Original
      If PadLst IsNot Nothing Then PadFig.Erase()
      DbsTrn.Commit()
    End Using
  End Sub

  ''' <summary>
  ''' Writes each triangle as a 3D face, colour ByLayer, on LayOid when it is valid; otherwise the
  ''' face keeps the database's default layer.
  ''' </summary>
  Private Sub DrawFaces(ByVal TriLst As List(Of Triangle), ByVal LayOid As ObjectId)
    Dim AddLst As New List(Of ObjectId)
    Dim GrpKey As String = GenDateTime.DateTimeKey(Nothing)
    Using DbsTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
      Dim MspRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
      For Each TriEnt As Triangle In TriLst
        Dim NewFac As New Autodesk.AutoCAD.DatabaseServices.Face
        NewFac.SetDatabaseDefaults()
        NewFac.SetVertexAt(0, TriEnt.PointA)
        NewFac.SetVertexAt(1, TriEnt.PointB)
        NewFac.SetVertexAt(2, TriEnt.PointC)
        ' A 3D face always has four corners, so repeating PointA as the fourth vertex makes it a
        ' triangle.
        NewFac.SetVertexAt(3, TriEnt.PointA)
        NewFac.ColorIndex = ColorByLayer
        If LayOid.IsValid Then NewFac.LayerId = LayOid
        MspRec.AppendEntity(NewFac)
        DbsTrn.AddNewlyCreatedDBObject(NewFac, True)
        AddLst.Add(NewFac.ObjectId)
      Next
      '-----------------------Group Results
      If GrpRes.Checked Then
        Dim GrpDic As DBDictionary = ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite)
        Dim NewGrp As New Group("Added: " & Format(Now, ""), True)
        GrpDic.SetAt(GrpKey, NewGrp)
        ActTrn.AddNewlyCreatedDBObject(NewGrp, True)
        NewGrp.Append(SupExtObjectId.ToCollection(AddLst))
      End If
      DbsTrn.Commit()
    End Using
  End Sub
End Class
