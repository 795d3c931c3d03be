' Adds survey points to the active drawing one at a time. On load the form restores its "retain"
' check boxes from registry values stored under ObjKey, fills the group list and the elevation
' list, and proposes the next point number. On close it writes those check boxes back. The user
' types or picks coordinates, and Process builds a SurveyPoint, passes it to Points.Add with the
' chosen group, then advances the number and clears each field whose retain box is unchecked.
Imports System.Math
Imports DotNetSupp
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class PntAddDialog
  ''' <summary>
  ''' Set while the fields are being reset after a successful add; Process exits at once while it is
  ''' True.
  ''' </summary>
  Private AddAct As Boolean = False

  Private Sub NxtNum_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NxtNum.Click
    Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
      ' The whole proposed number is selected so that typing replaces it rather than appending to
      ' it.
      PntNum.Text = GetNext.ToString
      PntNum.SelectionStart = 0
      PntNum.SelectionLength = Len(PntNum.Text)
      PntNum.Focus()
      Trans.Commit()
    End Using
  End Sub

  ''' <summary>
  ''' Serves both as the registry section for this dialog's settings and as the help topic passed to
  ''' ShowHelp.
  ''' </summary>
  Private ObjKey As String = "PntAddSng"

  Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    GenRegistry.RegPutValue("MapWorks", ObjKey, "RetGrp", RetGrp.Checked)
    GenRegistry.RegPutValue("MapWorks", ObjKey, "RetNor", RetNor.Checked)
    GenRegistry.RegPutValue("MapWorks", ObjKey, "RetEas", RetEas.Checked)
    GenRegistry.RegPutValue("MapWorks", ObjKey, "RetElv", RetElv.Checked)
    GenRegistry.RegPutValue("MapWorks", ObjKey, "RetDes", RetDes.Checked)
  End Sub

  Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
    If e.KeyCode = Keys.Escape Then Me.Close()
  End Sub

  Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
    If Not System.Diagnostics.Debugger.IsAttached Then Text = "MapWorks " & Text
    RetGrp.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "RetGrp", False)
    RetNor.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "RetNor", False)
    RetEas.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "RetEas", False)
    RetElv.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "RetElv", False)
    RetDes.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "RetDes", False)

    Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
      Dim GrpNam As List(Of String) = GroupNames()
      ' The first group is preselected only when the drawing has groups; otherwise the group box
      ' stays empty.
      If GrpNam.Count > 0 Then
        PntGrp.Items.AddRange(GrpNam.ToArray)
        PntGrp.Text = PntGrp.Items(0)
      End If

      PntNum.Text = GetNext.ToString

      ' The keys of GetNameDict let the elevation box hold either a number or a name, which
      ' Process resolves later.
      PntElv.Items.AddRange(KeyArray(GetNameDict))

      Trans.Commit()
    End Using

    ' Lets the form's KeyDown handler see Escape even when a child control has focus.
    Me.KeyPreview = True

    GenSystem.DoEvents()
  End Sub

  Private Sub PntPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PntPik.Click
    ' The form is hidden so the user can pick in the drawing, and it is shown again whether or not
    ' the pick succeeded.
    FormHide(ActEdt, Me, False)

    Dim optCor As New PromptPointOptions(vbCrLf & "DS> Point Location: ")
    Dim strCor As PromptPointResult = ActEdt.GetPoint(optCor)
    With strCor
      If .Status = PromptStatus.OK Then
        PntNor.Text = Format(.Value.Y, "0.00000000")
        PntEas.Text = Format(.Value.X, "0.00000000")
        ' A name in the elevation box is kept, for example "EG" stays, while blank or numeric text
        ' such as "12.5" is replaced by the picked Z.
        If Not RetElv.Checked AndAlso (PntElv.Text = "" Or IsNumeric(PntElv.Text)) Then PntElv.Text = Format(.Value.Z, "0.00000000")
        PntElv.Focus()
      End If
    End With

    FormShow(ActEdt, Me, False)
  End Sub

  Private Sub Process_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Process.Click
    If AddAct = True Then Exit Sub

    Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
      Dim NewPnt As New SurveyPoint

      If PntNor.Text.Length > 0 AndAlso PntEas.Text.Length > 0 Then
        NewPnt.Point = PntNum.Text
        NewPnt.Northing = PntNor.Text
        NewPnt.Easting = PntEas.Text
        ' There are three elevation cases: blank gives 0, numeric text is used as given, and any
        ' other text is a name passed to ElevAtPoint at the new location. Only a result above
        ' -32000 is applied.
        If PntElv.Text = "" Then
          NewPnt.Elevation = 0.0
        ElseIf IsNumeric(PntElv.Text) Then
          NewPnt.Elevation = PntElv.Text
        Else
          Dim TstElv As Double = ElevAtPoint(NewPnt.Location, PntElv.Text)
          If TstElv > -32000 Then SetElevAbsolute(NewPnt.Location, TstElv)
        End If
        NewPnt.RawDescription = PntDes.Text
        NewPnt.FullDescription = PntDes.Text

        Dim NewPnts As New List(Of SurveyPoint)({NewPnt})
        Dim AddPnts As List(Of ObjectId) = Points.Add(NewPnts, True, PntGrp.Text)

        ' Success means Add returned one ObjectId for the one point submitted.
        If AddPnts.Count = NewPnts.Count Then
          AddAct = True

          If IsNumeric(PntNum.Text) Then
            ' A numeric number is incremented, so "105" becomes "106". A non-numeric number is
            ' cleared.
            PntNum.Text = Format(CLng(PntNum.Text) + 1, "")
          Else
            PntNum.Text = ""
          End If

          If Not RetGrp.Checked Then PntGrp.Text = ""
          If Not RetNor.Checked Then PntNor.Text = ""
          If Not RetEas.Checked Then PntEas.Text = ""
          If Not RetElv.Checked Then PntElv.Text = ""
          If Not RetDes.Checked Then PntDes.Text = ""

          PntNum.Focus()

          AddAct = False
        Else
          MsgBox("Error Creating Point", MsgBoxStyle.Exclamation, Me.Text)
        End If
      Else
        MsgBox("Error Creating Point", MsgBoxStyle.Exclamation, Me.Text)
      End If

      ' The transaction is committed on both the success path and the error-message paths.
      Trans.Commit()
    End Using

    ActEdt.UpdateScreen()

    GenSystem.DoEvents()
  End Sub

  Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
    ShowHelp(ActEdt, ObjKey)
  End Sub

  Private Sub TilesKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles PntNor.KeyDown, PntEas.KeyDown, PntElv.KeyDown, PntDes.KeyDown, PntNum.KeyDown
    ' Ctrl+Enter in any of the five input fields acts as a click on Process.
    If e.Control And e.KeyCode = Keys.Enter Then Me.Process.PerformClick()
  End Sub

End Class
