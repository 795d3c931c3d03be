' A form that places section blocks for a chosen alignment into model space as columns, stacking
' each above the last. Load reads saved settings, fills the alignment, layer and block lists, then
' builds the section list. Changing the alignment keeps only blocks named as that alignment, a
' space and a station such as "1+250", ordered by station. Accept inserts each checked block in
' one transaction; the pick buttons hide the form while the editor prompts. Closing saves the
' settings under ObjKey for the next Load.
Imports DotNetSupp
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class SecInsert


  ''' <summary>
  ''' Stays True until Load has filled BlkLst, so list events fired during Load do nothing.
  ''' </summary>
  Private IsInit As Boolean = True
  Private BlkLst As List(Of String)
  Private ObjKey As String = "SecInsMul"

  Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

    'Init values
    Dim IsOkay As Boolean = True
    Dim InsX As Double = ToDouble(InsHor.Text)
    Dim InsY As Double = ToDouble(InsVer.Text)
    ' The column limit is absolute: with start Y 100 and a maximum distance of 500, MaxY is 600.
    Dim MaxY As Double = InsY + ToDouble(MaxDis.Text)
    ' Widest section of the current column, so the next column clears all of it.
    Dim ColWid As Double = 0.0

    'Begin coordinates if not picked
    If InsY = 0.0 And InsX = 0.0 Then
      ' The user is only asked when both start values are exactly zero, and the whole run is
      ' abandoned only on No.
      Dim Ans As MsgBoxResult = MsgBox("The beginning insertion point coordinates are " &
        "0,0" & vbCrLf &
        "so it appears that the starting point was not picked." & vbCrLf & vbCrLf & _
        "Do you wish to continue with these coordinates?", MsgBoxStyle.YesNo, Text)
      If Ans = MsgBoxResult.No Then IsOkay = False
    End If

    'Okay
    If IsOkay = True Then

      ' Every insertion shares this one transaction, so nothing is added unless Commit is reached.
      Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction()
        Dim BT As BlockTable = CType(ActDbs.BlockTableId.GetObject( _
          OpenMode.ForRead, False), BlockTable)
        Dim MS As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
        Dim LyoId As ObjectId = LayerAdd(ActDbs, DrwLay.Text, 8)
        Dim LyoRec As LayerTableRecord = CType(LyoId.GetObject( _
          OpenMode.ForWrite), LayerTableRecord)

        'Unfrozen and visible
        LyoRec.IsFrozen = False
        LyoRec.IsHidden = False

        'Display a progress bar
        ProgressInit(ActEdt, "Processing: ", SecLst.CheckedItems.Count)
        For Each BtrKey As String In SecLst.CheckedItems

          'Blocks to insert
          Dim BtrId As ObjectId = BT.Item(BtrKey)
          Dim SecBtr As BlockTableRecord =
          CType(BtrId.GetObject(OpenMode.ForRead, False), BlockTableRecord)
          Dim SecPnt As New Point3d(InsX, InsY, 0.0)
          ' Width and height come from the block definition's extents and drive the layout, not
          ' the reference's placement.
          Dim SecExt As Extents3d = SupExtEntity.Extents(SecBtr)

          'Block insert
          Using SecRef As New BlockReference(SecPnt, BT(BtrKey))
            SecRef.SetDatabaseDefaults()
            SecRef.LayerId = LyoId
            ' Index 256 is ByLayer, so the color follows the layer.
            SecRef.ColorIndex = 256
            SecRef.ScaleFactors = New Scale3d(1.0, 1.0, 1.0)

            'Add to the database
            MS.AppendEntity(SecRef)
            Trans.AddNewlyCreatedDBObject(SecRef, True)
          End Using

          'Next insertion point based on method
          ColWid = Math.Max(ColWid, SecExt.Width)
          ' The test runs after the section is placed, so the section that crosses MaxY stays in
          ' its column and only the next one moves. With start 0, MaxY 500, heights 200 and gap
          ' 10, sections go at 0, 210 and 420, and the fourth starts a new column.
          If DrwMth.SelectedIndex = 0 AndAlso SecPnt.Y + SecExt.Height > MaxY Then
            ' The new column is offset by the widest section of this column plus the gap. For
            ' example, widths 80 and 50 with gap 10 move X by 90.
            InsX += ColWid + ToDouble(GapDis.Text)
            ColWid = 0.0
            ' Y returns to the typed start value, not to a running value.
            InsY = ToDouble(InsVer.Text)
          Else
            ' For any method other than index 0 this branch always runs, giving one unbroken
            ' column.
            InsY += SecExt.Height + ToDouble(GapDis.Text)
          End If

          'Next cycle
          ProgressBump(ActEdt)

        Next BtrKey
        ProgressStop(ActEdt)

        'Commit here
        Trans.Commit()

      End Using

      'Close
      Me.Close()

    End If

  End Sub

  Private Sub AliLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliLst.SelectedIndexChanged

    'Make sure that we are loaded
    If IsInit = False Then

      'Init
      SecLst.Items.Clear()
      ' Keyed by station, then name, so views of one station are all listed.
      Dim SecOrd As New SortedDictionary(Of Tuple(Of Double, String), String)

      'Filter
      For Each BlkNam As String In BlkLst
        If BlkNam.Contains("+") AndAlso BlkNam.Contains(" ") Then

          'Break up
          Dim Pos As Integer = BlkNam.LastIndexOf(" ")
          Dim Ali As String = BlkNam.Substring(0, Pos)
          Dim Ind As String = BlkNam.Substring(Pos + 1)
          ' A suffix that is not numeric once "+" is removed is no station, so that block is passed over.
          If Ali.ToUpper = AliLst.Text.ToUpper AndAlso IsNumeric(Ind.Replace("+", "")) Then
            ' Removing "+" turns "1+250" into station 1250.
            Dim Val As Double = CDbl(Ind.Replace("+", ""))
            SecOrd.Add(Tuple.Create(Val, BlkNam), BlkNam)
          End If

        End If
      Next
      If SecOrd.Count > 0 Then
        For Each SecRow As KeyValuePair(Of Tuple(Of Double, String), String) In SecOrd
          SecLst.Items.Add(SecRow.Value)
        Next
      End If
      ' Every newly listed section starts checked.
      SelAll_Click(Nothing, Nothing)

    End If

  End Sub

  Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
    Me.Close()
  End Sub

  Private Sub DrwMth_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrwMth.SelectedIndexChanged
    ' Only method index 0 uses the maximum distance, so its controls are enabled just then.
    Dim IsArr As Boolean = IIf(DrwMth.SelectedIndex = 0, True, False)
    MaxLbl.Enabled = IsArr
    MaxDis.Enabled = IsArr
    MaxPik.Enabled = IsArr
  End Sub

  Private Sub GapPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GapPik.Click
    'Init
    FormHide(ActEdt, Me, False)
    Dim Prm As New PromptDistanceOptions(vbCrLf & "DS> Gap Distance:")
    Dim Res As PromptDoubleResult = ActEdt.GetDistance(Prm)
    ' On a cancelled prompt the gap text keeps its old value.
    If Res.Status = PromptStatus.OK Then GapDis.Text = Res.Value.ToString("0.000")
    FormShow(ActEdt, Me, False)
  End Sub

  Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
    'Show
    ShowHelp(ActEdt, ObjKey)
  End Sub

  Private Sub InsPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsPik.Click
    'Init
    FormHide(ActEdt, Me, False)
    Dim Prm As New PromptPointOptions(vbCrLf & "DS> Pick Beginning Point:")
    Dim Res As PromptPointResult = ActEdt.GetPoint(Prm)
    If Res.Status = PromptStatus.OK Then
      ' Only X and Y are kept; the picked Z is dropped.
      InsHor.Text = Res.Value.X.ToString("0.000")
      InsVer.Text = Res.Value.Y.ToString("0.000")
    End If
    FormShow(ActEdt, Me, False)
  End Sub

  Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    'Init
    If Debugger.IsAttached = False Then Text = "MapWorks " & Text
    ' These four keys are the ones Load reads back, with its defaults used when a key is absent.
    RegPutValue("MapWorks", ObjKey, "DrwMth", DrwMth.Text)
    RegPutValue("MapWorks", ObjKey, "GapDis", GapDis.Text)
    RegPutValue("MapWorks", ObjKey, "MaxDis", MaxDis.Text)
    RegPutValue("MapWorks", ObjKey, "DrwLay", DrwLay.Text)
  End Sub

  Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    'Theme
    If DarkTheme(ActEdt) Then
      SetDark(Me, AppUseBlu)
    End If

    'Init values
    DrwMth.Text = CStr(RegGetValue("MapWorks", ObjKey, "DrwMth", DrwMth.Items(0)))
    GapDis.Text = CStr(RegGetValue("MapWorks", ObjKey, "GapDis", "10.0"))
    MaxDis.Text = CStr(RegGetValue("MapWorks", ObjKey, "MaxDis", "500.0"))
    DrwLay.Text = CStr(RegGetValue("MapWorks", ObjKey, "DrwLay", "Sections"))

    'Workers
    Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction()

      'Initialize the alignment list
      Dim AliLst As List(Of String) = Alignments.GetList()
      If AliLst.Count > 0 Then
        ' The local list shadows the combo box of the same name, so Me. is needed to reach the
        ' control.
        Me.AliLst.Items.AddRange(AliLst.ToArray)
        Me.AliLst.SelectedIndex = 0
      End If

      'Initialize the layer name
      Me.DrwLay.Items.AddRange(LayerList(ActDbs, False).ToArray())

      'Initialize the block reference
      BlkLst = BlockList(ActDbs, False, False)

      'Commit
      Trans.Commit()

    End Using

    'Unload the initialize condition
    IsInit = False
    ' With IsInit now False this call fills the section list for the alignment chosen above.
    AliLst_SelectedIndexChanged(Nothing, Nothing)

  End Sub

  Private Sub MaxPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaxPik.Click
    'Init
    FormHide(ActEdt, Me, False)
    Dim Prm As New PromptDistanceOptions(vbCrLf & "DS> Maximum Distance:")
    Dim Res As PromptDoubleResult = ActEdt.GetDistance(Prm)
    If Res.Status = PromptStatus.OK Then MaxDis.Text = Res.Value.ToString("0.000")
    FormShow(ActEdt, Me, False)
  End Sub

  Private Sub SelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelAll.Click
    ' Checking items in a loop lets an empty list pass through with no effect.
    For Row As Integer = 0 To SecLst.Items.Count - 1
      SecLst.SetItemChecked(Row, True)
    Next
  End Sub

  Private Sub SelNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelNon.Click
    For Row As Integer = 0 To SecLst.Items.Count - 1
      SecLst.SetItemChecked(Row, False)
    Next
  End Sub

End Class
