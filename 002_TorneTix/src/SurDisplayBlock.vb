' A dialog that draws the chosen surfaces into model space as points, 3D faces, a closed outer
' border and minor and major contour polylines, each kind on the layer typed in the form. Load
' fills the list with the active drawing's surface names and restores the splitter width from the
' registry. Accept does all drawing in one transaction: it empties the ticked layers, then adds
' every entity through AddOnLayer. Closing the form stores the splitter width again.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry

Public Class SurDisplayBlock
  ''' <summary>
  ''' Serves both as the registry key for the splitter width and as the help topic.
  ''' </summary>
  Private ObjKey As String = "SurDisBlk"

  Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click
    ' SelectedIndex is -1 only when nothing is selected, so the drawing runs only with at least
    ' one surface chosen.
    If SurLst.SelectedIndex > -1 Then
      Dim Adb As Autodesk.AutoCAD.DatabaseServices.Database
      Adb = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
      Using Trn As Transaction = Adb.TransactionManager.StartTransaction
        Dim Bte As BlockTable = Adb.BlockTableId.GetObject(OpenMode.ForWrite)
        Dim Ent As BlockTableRecord = Trn.GetObject(Bte(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

        ' Each ticked layer is emptied first where asked; a blank layer name is the current layer.
        Dim EmpLay As New Dictionary(Of CheckBox, TextBox) From {{PntEmp, PntLay}, {FacEmp, FacLay}, {BdrEmp, BdrLay}, {MinEmp, MinLay}, {MajEmp, MajLay}}
        ' Layers are emptied before anything is drawn, so entities added in this run are not
        ' removed again.
        For Each EmpPar As KeyValuePair(Of CheckBox, TextBox) In EmpLay
          If EmpPar.Key.Checked AndAlso EmpPar.Value.Text <> "" Then SupExtDatabase.LayerEmpty(Adb, EmpPar.Value.Text)
        Next

        For Each SurNam As String In SurLst.SelectedItems
          Surfaces.Activate(SurNam)
          Dim SurPts As List(Of Point3d) = Surfaces.GetPoints(SurNam)
          If PntTog.Checked Then
            For Each SurPnt As Point3d In SurPts
              AddOnLayer(Trn, Ent, New DBPoint(SurPnt), PntLay.Text)
            Next
          End If
          If FacTog.Checked Then
            For Each SurTri As Triangle In Surfaces.GetTriangles(SurNam)
              AddOnLayer(Trn, Ent, New Face(SurTri.PointA, SurTri.PointB, SurTri.PointC, True, True, True, True), FacLay.Text)
            Next
          End If
          If BdrTog.Checked Then
            Dim BdrPts As List(Of Point3d) = Surfaces.OuterBorder(Surfaces.GetObjectId(SurNam))
            ' A border with fewer than two points is skipped; the True argument closes the 3D
            ' polyline.
            If BdrPts.Count > 1 Then AddOnLayer(Trn, Ent, New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(BdrPts), True), BdrLay.Text)
          End If
          If (MinTog.Checked OrElse MajTog.Checked) AndAlso SurPts.Count > 0 Then
            ' Contours at every drawing interval between the lowest and highest point; every fifth
            ' is major, as the surfaces draw theirs.
            Dim ConInt As Double = MapDefault.SurDrwInt
            Dim MinElv As Double = SurPts.Min(Function(p) p.Z), MaxElv As Double = SurPts.Max(Function(p) p.Z)
            ' Levels are whole multiples of the interval. For example, with interval 0.5, lowest
            ' 101.2 and highest 103.9, the indices run from Ceiling(202.4)=203 to
            ' Floor(207.8)=207, giving elevations 101.5 to 103.5.
            For LvlIdx As Long = CLng(Math.Ceiling(MinElv / ConInt)) To CLng(Math.Floor(MaxElv / ConInt))
              ' In that example, index 205 (102.5) is major. A negative index such as -5 also
              ' gives Mod 0, so majors stay every fifth level below zero.
              Dim IsMaj As Boolean = (LvlIdx Mod 5 = 0)
              If Not If(IsMaj, MajTog.Checked, MinTog.Checked) Then Continue For
              For Each ConPts As List(Of Point3d) In Surfaces.Contours(SurNam, LvlIdx * ConInt)
                ' A contour piece needs two points to form a polyline.
                If ConPts.Count < 2 Then Continue For
                Dim ConPln As New Polyline
                For PntIdx As Integer = 0 To ConPts.Count - 1
                  ' Vertices are flattened to 2D with zero bulge and width, so segments are
                  ' straight; the Z is kept through Elevation below.
                  ConPln.AddVertexAt(PntIdx, SupExtPoint3d.To2D(ConPts(PntIdx)), 0, 0, 0)
                Next
                ConPln.Elevation = LvlIdx * ConInt
                AddOnLayer(Trn, Ent, ConPln, If(IsMaj, MajLay.Text, MinLay.Text))
              Next
            Next
          End If
        Next

        ' If an exception escapes before this, the Using disposes the uncommitted transaction and
        ' the added entities are not kept.
        Trn.Commit()
      End Using
      Me.Close()
    Else
      MsgBox("No Surface Selected", MsgBoxStyle.Exclamation, Text)
    End If
  End Sub

  ''' <summary>
  ''' Adds an entity to model space on the named layer (the current one when blank).
  ''' </summary>
  Private Sub AddOnLayer(ByVal Trn As Transaction, ByVal ModSpc As BlockTableRecord, ByVal NewEnt As Entity, ByVal LayNam As String)
    ' Defaults are applied first; setting them after LayerId would put the entity back on the
    ' current layer.
    NewEnt.SetDatabaseDefaults()
    NewEnt.LayerId = SupExtDatabase.LayerAdd(ModSpc.Database, LayNam, -1)
    ModSpc.AppendEntity(NewEnt)
    ' Registers the new entity with the transaction so it is saved on commit.
    Trn.AddNewlyCreatedDBObject(NewEnt, True)
  End Sub

  Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel.Click
    Me.Close()
  End Sub

  Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
    ' Read back in MainForm_Load to restore the layout.
    RegPutValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width)
  End Sub

  Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
    If e.KeyCode = Keys.Escape Then
      Me.Close()
    End If
  End Sub

  Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
    If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then SetDark(Me, AppUseBlu)
    If Not Debugger.IsAttached Then
      Me.Text = "MapWorks " & Me.Text
    End If
    ' The panel's designed width is the fallback when nothing is stored.
    SplCon.SplitterDistance = RegGetValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width)
    Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      SurLst.Items.AddRange(SupExtDictionary.KeyArray(Surfaces.GetNameDict()))
      Trn.Commit()
    End Using
    ' Selecting the first surface enables Accept through SurLst_SelectedIndexChanged.
    If SurLst.Items.Count > 0 Then SurLst.SelectedIndex = 0
    ' Lets the form see Escape before the focused control does.
    Me.KeyPreview = True
  End Sub

  Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click
    SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
  End Sub

  Private Sub SurLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SurLst.SelectedIndexChanged
    SurSta.Text = "(" & SurLst.SelectedItems.Count & ") Surfaces Selected"
    Accept.Enabled = SurLst.SelectedItems.Count > 0
  End Sub

End Class
