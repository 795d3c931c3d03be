Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports DotNetSupp
''' <summary>
''' Dialog that turns selected drawing objects into numbered survey points. It holds the current
''' selection and reads and writes its options under ObjKey.
''' </summary>
Public Class PntAddObjects

#Region " Private Declarations "

  ' Selected Object Object List ...
  Private OidLst As New List(Of ObjectId)

  ' Registry Key ...
  Private ObjKey As String = "PntAddObj"

#End Region

#Region " Globals "

  Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click

    ' Declarations ...
    Dim PntNum As Integer
    ' Start time for the elapsed seconds echoed at the end.
    Dim BegTim As Date = Now
    ' Exclusions are compared as plain strings after spaces are stripped. So "3, 5" excludes "3"
    ' and "5", but "05" never matches an incremented "5".
    Dim ExcLst As New List(Of String)

    ' Set Error String ...
    Dim ErrStr As String = String.Empty

    ' Validate Exclusions ...
    If GenStrings.IsValid(DesExc.Text) Then

      ' Set Unspaced Text ...
      DesExc.Text = GenStrings.StripSpaces(DesExc.Text)

      ' Set Exclusion Array ...
      ExcLst = New List(Of String)(DesExc.Text.Split(","c))

    Else
      ' *** No Exclusions ...

    End If

    ' Echo ...
    Call ActEdt.EchoString("DS> Processing Specifications ... ", False)

    ' Yield ...
    Call GenSystem.DoEvents()

    ' Start Transaction ...
    Using Trn As Transaction = ActDbs.TransactionManager.StartTransaction

      ' Get Number List ...
      Dim NumLst As List(Of Integer) = Points.GetNumbers()

      ' Proceed on New Number ...
      If Not NumLst.Contains(BegNum.Text.ToInteger) Then

        ' Declarations ...
        Dim IntPrs As New List(Of Point3d)
        Dim FndLst As New List(Of Point3d)

        ' Get Points ...
        Dim PntLst As List(Of SurveyPoint) = Points.GetAll

        ' Load Existing Coordinate Array ...
        For Each Son As SurveyPoint In PntLst
          FndLst.Add(Son.Location)
        Next

        ' Get Parameters ...
        Dim DisDouble As Double = DisDis.Text.ToDouble

        ' Check Point Processing Options ...
        If PtsAlo.Checked Then

          ' Process Objects ...
          For Each Oid As ObjectId In OidLst

            ' Get Object ...
            Dim Ent As Entity = Oid.GetObject(OpenMode.ForRead)

            ' Process This Method ...
            If PrcVtx.Checked Then

              ' Get Points ...
              Dim PntArr As List(Of Point3d) = SupExtEntity.Points(Ent, 0.0)

              ' Load Array ...
              IntPrs.AddRange(PntArr.ToArray)

            ElseIf PrcEnd.Checked Then
              ' Only objects that derive from Curve have end points; any other selected object is
              ' skipped.
              Dim Crv As Curve = TryCast(Ent, Curve)
              If Crv IsNot Nothing Then
                IntPrs.Add(Crv.StartPoint)
                IntPrs.Add(Crv.EndPoint)
              End If
            ElseIf PrcGeo.Checked Then
              IntPrs.Add(SupExtExtents3d.Center(Ent.GeometricExtents))

            ElseIf PrcInt.Checked Then

              ' Get Points ...
              Dim PntArr As List(Of Point3d) = SupExtEntity.Points(Ent, IntDis.Text.ToDouble)

              ' Load Array ...
              IntPrs.AddRange(PntArr.ToArray)

            End If
          Next

        End If

        ' Check Intersection Processing Options ...
        If PtsInt.Checked Then

          ' Process Objects ...
          For Each Oid1 As ObjectId In OidLst
            ' Every pair is visited twice, as (A,B) and (B,A), so each intersection is collected
            ' twice before duplicates are purged. The work grows with the square of the selection
            ' size.
            For Each Oid2 As ObjectId In OidLst

              ' Do Not Process Same Entity ...
              If Not Oid2.Equals(Oid1) Then

                ' Get Entities ...
                Dim E1 As Entity = Oid1.GetObject(OpenMode.ForRead)
                Dim E2 As Entity = Oid2.GetObject(OpenMode.ForRead)

                ' Proceed on Valid Geometry ...
                If SupExtEntity.IsLinear(E1) AndAlso SupExtEntity.IsLinear(E2) Then

                  ' Get Points ...
                  Dim PntArr As List(Of Point3d) = SupExtEntity.IntersectPoints(E1, E2)

                  ' Load Array ...
                  IntPrs.AddRange(PntArr.ToArray)

                End If

              End If
            Next
          Next

        End If

        ' Echo ...
        Call ActEdt.SetStatus("Purging Duplicates")

        ' Yield ...
        Call GenSystem.DoEvents()

        ' Purge Duplicates ...
        Call SupExtPoint3d.PurgeDups(IntPrs, True)

        ' Clear Status ...
        Call ActEdt.SetStatus("")

        ' Declarations ...
        Dim PntPrs As New List(Of Point3d)

        ' Enforce Discards ...
        If FndLst.Count > 0 Then

          ' Check Distance Options ...
          For Each Pnt As Point3d In IntPrs

            ' Proceed ...
            If Not FndLst.Contains(Pnt) Then

              ' Initialize Flag ...
              Dim TooCls As Boolean = False

              ' Check Distance ...
              If DisDouble > 0.0 Then
                ' A zero or negative distance disables this test, so only exact matches are
                ' dropped. With 1.0, a candidate 0.6 from any found point is discarded.
                For Each Son As Point3d In FndLst
                  If SupExtMath.Distance(Pnt, Son, False) < DisDouble Then
                    TooCls = True
                    Exit For
                  End If
                Next
              End If

              ' Load Point Pairs ...
              If Not TooCls Then
                PntPrs.Add(Pnt)
                ' Accepted points join the found list, so later candidates must also stay at least
                ' DisDouble away from points created earlier in this same run.
                FndLst.Add(Pnt)
              End If

            End If

          Next

        Else
          ' When the drawing has no existing points, every purged candidate is kept and no
          ' distance test runs.
          PntPrs = IntPrs
        End If

        ' Declarations ...
        Dim PntLst1 As New List(Of SurveyPoint)

        ' Set Counters ...
        PntNum = BegNum.Text.ToInteger

        ' Has Pluses ...
        Dim DesAlo As String = PntDes.Text
        ' A trailing plus turns on auto-increment and is never stored. Only the last
        ' space-separated word advances, and only when the description has at least two words. For
        ' example, "PIN 7+" gives "PIN 7", then "PIN 8"; with exclusions "8,9" the second point
        ' gets "PIN 10". A non-numeric last word advances as a spreadsheet column letter, with
        ' "99" appended only so it parses as a cell reference.
        Dim HasCon As Boolean = PntDes.Text.EndsWith("+")

        ' Remove Pluses ...
        If HasCon Then DesAlo = DesAlo.Substring(0, DesAlo.Length - 1)

        ' Build Point Database ...
        For Each MapPnt As Point3d In PntPrs

          ' Load Code ...
          Dim SrvPnt As New SurveyPoint
          ' Numbers step by IntNum from BegNum; for example, 100 with interval 2 gives 100, 102,
          ' 104. Only the first number is checked against existing ones.
          SrvPnt.Point = PntNum.ToString
          SrvPnt.Location = MapPnt

          ' Elevation ...
          If GenStrings.IsValid(PntElv.Text) Then
            ' Numeric text is a fixed elevation and any other text names a surface. Blank text
            ' leaves the elevation untouched.
            If IsNumeric(PntElv.Text) Then
              SrvPnt.Elevation = CDbl(PntElv.Text)
            Else
              SrvPnt.Elevation = Surfaces.ElevAtPoint(SrvPnt.Location, PntElv.Text)
            End If
          End If

          ' Load Description ...
          SrvPnt.RawDescription = DesAlo
          ' The increment runs after the point is added, so the first point carries the
          ' description as typed, minus the plus.
          SrvPnt.FullDescription = DesAlo
          PntLst1.Add(SrvPnt)

          ' Increment Counter ...
          PntNum += IntNum.Text.ToInteger

          ' Has Increment ...
          If HasCon Then

            ' Get Description Words ...
            Dim DesArr As New List(Of String)(DesAlo.Split(" "c))

            ' Enforce Spaces ...
            If DesArr.Count > 1 Then

              ' Get Last Word ...
              Dim DesBas As String = DesArr(DesArr.Count - 1)

              ' *** Numeric Last Word ...
              If IsNumeric(DesBas) Then

                ' Loop While Still Excluded ...
                Do

                  ' Increment Works ...
                  DesBas = GenInteger.Add(DesBas.ToInteger, 1).ToString

                  ' Increment While Excluded ...
                Loop While ExcLst.Contains(DesBas)

                ' Save Increment ...
                DesArr(DesArr.Count - 1) = DesBas

              Else

                ' Loop While Still Excluded ...
                Do

                  ' Get Last Word ...
                  Dim RowCol As GenInteger.IntegerPair = GenExcelFunc.ExcelRowCol(DesBas & "99")

                  ' Excel Increment ...
                  DesBas = GenExcelFunc.ColumnLetter(CInt(GenInteger.Add(RowCol.Item2, 1).ToString))

                  ' Increment While Excluded ...
                Loop While ExcLst.Contains(DesBas)

                ' Save Increment ...
                DesArr(DesArr.Count - 1) = DesBas

              End If
            End If

            ' Increment Description ...
            DesAlo = GenStrings.Joined(DesArr, " ")

          End If
        Next

        ' Check for Points ...
        If PntLst1.Count > 0 Then

          ' Echo ...
          Call ActEdt.SetStatus("Posting Points")

          ' Yield ...
          Call GenSystem.DoEvents()

          ' Post Points ...
          Call Points.Add(PntLst1, False, PntGrp.Text)

          ' Clear Status ...
          Call ActEdt.SetStatus("")

        Else
          ' *** No Points Found ...

          ' Report ...
          Call ActEdt.EchoString("DS> No Qualifying Points Found !!!", True)

          ' Yield ...
          Call GenSystem.DoEvents()

        End If

      Else
        ' A taken starting number creates nothing. The transaction still commits and the form
        ' stays open for a new number.
        ErrStr = "Specified Starting Point Exists"
      End If

      ' Commit Transaction ...
      Trn.Commit()

    End Using

    ' Report Finished ...
    Call ActEdt.EchoString("DS> Processing Specifications ... " & Now.Subtract(BegTim).TotalSeconds.ToString("0.0000 Seconds"), True)

    ' Yield ...
    Call GenSystem.DoEvents()

    ' Throw Errors ...
    If GenStrings.IsValid(ErrStr) Then
      ' The message leaves the form open; Close runs only when there is no error.
      MsgBox(ErrStr, MsgBoxStyle.Exclamation, Text)
    Else

      ' Close Form ...
      Call Me.Close()

    End If

  End Sub

  Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click

    ' Close Form ...
    Call Me.Close()

  End Sub

  ''' <summary>
  ''' The form is hidden while picking in the drawing and shown again whatever the prompt result.
  ''' </summary>
  Private Sub ObjSel_Click(sender As System.Object, e As System.EventArgs) Handles ObjSel.Click

    ' Hide Me ...
    Call ActEdt.FormHide(Me, False)

    ' Echo ...
    Call ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")

    ' Create Filter ...
    Dim Filter As New List(Of TypedValue)
    ' Only these DXF entity names can be picked; the list is comma-separated with no spaces.
    Filter.Add(New TypedValue(DxfCode.Start, "ARC,3DFACE,INSERT,LINE,LWPOLYLINE,MLINE,POINT,POLYLINE,SPLINE,AECC_PARCEL_SEGMENT"))

    ' Create Selection Filter ...
    Dim Selfil As New SelectionFilter(Filter.ToArray)

    ' Prompt for Selection Set ...
    Dim Selres As PromptSelectionResult = ActEdt.GetSelection(Selfil)

    ' Test Selection Test ...
    If Selres.Status = PromptStatus.OK Then

      ' Reset Object ObjectId List ...
      OidLst = New List(Of ObjectId)(Selres.Value.GetObjectIds)
      ' A cancelled prompt keeps the previous list. Accept is first enabled here, after a
      ' successful selection.
      ObjRes.Text = "(" & Format(OidLst.Count, "") & ") Objects Selected"

      ' Enable Menu ...
      Accept.Enabled = True

    End If

    ' Show Me ...
    Call ActEdt.FormShow(Me, False)

    ' Activate Focus ...
    Accept.Focus()

  End Sub

  ''' <summary>
  ''' Runs on every close, Cancel included, so option edits persist even when nothing is created.
  ''' </summary>
  Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    ' Store Process Registry Values ...
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "PtsAlo", PtsAlo.Checked)
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "PrcVtx", PrcVtx.Checked)
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "PrcEnd", PrcEnd.Checked)
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "PrcGeo", PrcGeo.Checked)
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "PrcInt", PrcInt.Checked)
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "PtsInt", PtsInt.Checked)
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "PntDes", PntDes.Text)
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "DesExc", DesExc.Text)
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "IntDis", IntDis.Text)
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "DisDis", DisDis.Text)
    Call GenRegistry.RegPutValue("MapWorks", ObjKey, "IntNum", IntNum.Text)

  End Sub

  Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    ' Failures while loading are reported and the dialog still opens.
    Try

      ' Update for Dark Theme ...
      If ActEdt.DarkTheme Then Call GenForms.SetDark(Me, AppUseBlu)

      ' Set Debug Window ...
      If Not System.Diagnostics.Debugger.IsAttached Then Text = "MapWorks " & Text

      ' Set Process Parameters ...
      PtsAlo.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "PtsAlo", True)
      PrcEnd.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "PrcEnd", False)
      ' Checking a radio button clears its siblings in the same panel, so if more than one stored
      ' value is True, the later assignment wins.
      PrcVtx.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "PrcVtx", True)
      PrcGeo.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "PrcGeo", False)
      PrcInt.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "PrcInt", False)
      PtsInt.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "PtsInt", False)
      PntDes.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "PntDes", "")
      DesExc.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "DesExc", "")
      IntDis.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "IntDis", "10.0")
      DisDis.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "DisDis", "1.0")
      IntNum.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "IntNum", "1")

      ' Start Transaction ...
      Using Trn As Transaction = ActDbs.TransactionManager.StartTransaction

        ' Get Starting Number ...
        BegNum.Text = Points.GetNext.ToString

        ' Initialize Surface Combo Box ...
        PntElv.Items.AddRange(SupExtDictionary.KeyArray(Surfaces.GetNameDict))

        ' Get GroupNames ...
        Dim SysGrp As List(Of String) = Points.GroupNames

        ' Load Combo ...
        If SysGrp.Count > 0 Then

          ' Initialize Combo ...
          PntGrp.Items.AddRange(SysGrp.ToArray)
          ' The first group is preselected; with no groups the text stays blank when points are
          ' posted.
          PntGrp.Text = PntGrp.Items.Item(0)

        End If

        ' Commit Transaction ...
        Trn.Commit()

      End Using

      ' Initialize Form ...
      Accept.Enabled = False

    Catch ex As System.Exception

      ' Handle Exception ...
      Call AppSupport.ShoAppException(ex)

    End Try

  End Sub

  ''' <summary>
  ''' Both check boxes share this handler, but only PtsAlo governs the method controls.
  ''' </summary>
  Private Sub PtsOpt_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles PtsAlo.CheckedChanged, PtsInt.CheckedChanged

    ' Set Controls ...
    PrcVtx.Enabled = PtsAlo.Checked
    PrcEnd.Enabled = PtsAlo.Checked
    PrcGeo.Enabled = PtsAlo.Checked
    PrcInt.Enabled = PtsAlo.Checked
    IntDis.Enabled = PtsAlo.Checked
    IntLbl.Enabled = PtsAlo.Checked

  End Sub

  ''' <summary>
  ''' ObjKey also serves as the help topic.
  ''' </summary>
  Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click

    ' Show Help ...
    Call ActEdt.ShowHelp(ObjKey)

  End Sub

#End Region

End Class
