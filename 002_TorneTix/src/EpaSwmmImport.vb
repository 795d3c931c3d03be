' Imports an EPA SWMM .inp file into the active AutoCAD drawing through a dialog. FilSel_Click
' parses the file into the shared dictionaries and DataSet: node coordinates, polygon and conduit
' vertices, symbols, conduit end nodes, and the CONDUITS, JUNCTIONS and SUBCATCHMENTS tables. It
' then enables Accept, so a file must be read before drawing. Accept_Click draws all of it in one
' transaction: labelled subcatchment polygons, grouped and labelled conduit polylines, and markers
' for nodes and symbols. The form's options are kept in the registry between sessions.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Partial Public Class EpaSwmmImport

  Dim DrwGeo As New List(Of String)
  ''' <summary>
  ''' Holds one DataTable per parsed section, named after the section without brackets (for example
  ''' "SUBCATCHMENTS"). Its columns are typed String or Double by header name.
  ''' </summary>
  Dim DatSet As New DataSet

  ''' <summary>
  ''' Conduit name mapped to its start and end node names, taken from FromNode/InletNode and
  ''' ToNode/OutletNode. Accept_Click looks both names up in CrdDic.
  ''' </summary>
  Dim ConDic As New Dictionary(Of String, GenStrings.StringPair)
  Dim CrdDic As New Dictionary(Of String, Point3d)
  ''' <summary>
  ''' Subcatchment name mapped to the value in its third column. Accept_Click resolves that value
  ''' through CrdDic to find where the dashed leader should point.
  ''' </summary>
  Dim DasDic As New Dictionary(Of String, String)
  Dim SymDic As New Dictionary(Of String, Point3d)

  ''' <summary>
  ''' Polygon and conduit vertex lists keyed by object name. A point is stored only once per name,
  ''' so a repeated closing vertex is dropped and the polyline is later closed explicitly.
  ''' </summary>
  Dim GonDic As New Dictionary(Of String, List(Of Point3d))
  Dim VtxDic As New Dictionary(Of String, List(Of Point3d))

  ''' <summary>
  ''' Key used for the registry settings and for the help topic.
  ''' </summary>
  Dim ObjKey As String = "EpaSwmImp"

  '''<summary>Accept Button Click Event</summary>
  Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

    Using SubTrn As Transaction = ActDbs.TransactionManager.StartTransaction
      Dim MspRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

      Dim DasTyp As ObjectId = LtypeAdd(ActDbs, "DASHED")

      ' Subcatchment output is built in a table named SubCatchments. Its first column holds the
      ' hex handle of each drawn polygon and the rest copy the parsed SUBCATCHMENTS columns.
      If GonDic.Count > 0 Then

        Dim DaTab As New DataTable
        If DatSet.Tables.Contains("SUBCATCHMENTS") Then
          DaTab.TableName = "SubCatchments"
          DaTab.Columns.Add("Handle", GetType(String))
          Dim DatTab As DataTable = DatSet.Tables.Item("SUBCATCHMENTS")
          For Each DatCol As DataColumn In DatTab.Columns
            DaTab.Columns.Add(DatCol.ColumnName, DatCol.DataType)
          Next
        End If

        Dim DCatSiz As Double = GenStrings.ToDouble(CatSiz.Text)
        Dim LayGon As ObjectId = LayerAdd(ActDbs, "Polygons", 7)

        For Each GonKvp As KeyValuePair(Of String, List(Of Point3d)) In GonDic

          Dim StrLab As String = LabTpl.Text
          Dim UsrPnt As Point3d = Nothing
          Dim GonObj As ObjectId = ObjectId.Null
          Dim VtxAry As List(Of Point3d) = GonKvp.Value

          Dim GonLwp As Polyline = AddLwPolyline(MspRec, VtxAry, Nothing)
          GonLwp.LayerId = LayGon
          GonLwp.Closed = True
          GonObj = GonLwp.ObjectId

          ' Placeholders are replaced as plain text. A template "<Name>" plus a line break plus
          ' "<Area>" for subcatchment S1 with area 4.2 gives "S1" over "4.2".
          StrLab = StrLab.Replace("<Name>", GonKvp.Key)

          If DatSet.Tables.Contains("SUBCATCHMENTS") Then
            Dim DatTab As DataTable = DatSet.Tables.Item("SUBCATCHMENTS")
            ' The filter doubles single quotes so that a name such as O'Hara stays a valid
            ' DataTable.Select literal. Data is copied only when exactly one row matches, so
            ' duplicate or missing names leave the template partly unfilled.
            Dim DatRow() As DataRow = DatTab.Select("Name = '" & GonKvp.Key.Replace("'", "''") & "'")
            If DatRow.Length = 1 Then

              Dim HndStr As String = GonObj.Handle.Value.ToString("X")
              Dim DaaRow As DataRow = DaTab.Rows.Add(HndStr)

              For Each RowCol As DataColumn In DatTab.Columns
                Dim FldNam As String = RowCol.ColumnName

                ' Null fields are skipped, so their placeholders stay in the label text.
                If Not IsDBNull(DatRow(0)(FldNam)) Then

                  Dim StrVal As String = DatRow(0)(FldNam)
                  If DaTab.Columns.Contains(FldNam) Then DaaRow(FldNam) = StrVal
                  StrLab = StrLab.Replace("<" & FldNam & ">", StrVal)

                End If

                ' The Name column is the trigger for finding the leader target: the name's
                ' third-column value is looked up in DasDic, and its coordinate in CrdDic.
                If FldNam.Equals("Name") Then
                  Dim GonNam As String = DatRow(0)(0)
                  If DasDic.ContainsKey(GonNam) AndAlso
                     CrdDic.ContainsKey(DasDic(GonNam)) Then UsrPnt = CrdDic(DasDic(GonNam))
                End If
              Next
            End If
          End If

          ' The label goes at a centroid that is forced inside the polygon, so concave outlines
          ' still hold their label.
          Dim LabPnt As Point3d = Centroid(VtxAry, SupExtPoint3d.CentroidMethod.AlwaysInside)
          ' The list index is zero-based and attachment points start at one. The default index 4
          ' gives 5, which is MiddleCenter.
          Dim LabAl As Integer = AliLst.SelectedIndex + 1
          Dim LabTxt As MText = AddMtext(MspRec, LabPnt, 0, LabAl, StrLab).GetObject(OpenMode.ForWrite)
          LabTxt.TextHeight = DCatSiz

          If UsrPnt.IsValid Then
            Dim DasAry As New List(Of Point3d)(2)
            DasAry.Add(LabPnt)
            DasAry.Add(UsrPnt)
            Dim DasLwp As Polyline = AddLwPolyline(MspRec, DasAry, Nothing)
            DasLwp.LayerId = LayGon
            DasLwp.LinetypeId = DasTyp

            ' Two vertices with bulge 1 make two half-circles, giving a filled ring. With a text
            ' size of 50, the ring has a diameter of 10 and a width of 5.
            Dim PntMrk As New Polyline
            PntMrk.SetDatabaseDefaults()
            PntMrk.AddVertexAt(0, New Point2d(UsrPnt.X - DCatSiz * 0.1, UsrPnt.Y), 1, DCatSiz * 0.1, DCatSiz * 0.1)
            PntMrk.AddVertexAt(1, New Point2d(UsrPnt.X + DCatSiz * 0.1, UsrPnt.Y), 1, DCatSiz * 0.1, DCatSiz * 0.1)
            PntMrk.Closed = True
            PntMrk.LayerId = LayGon
            MspRec.AppendEntity(PntMrk)
            SubTrn.AddNewlyCreatedDBObject(PntMrk, True)

          End If

        Next

        ' The table is stored only when something was matched, so a file without subcatchment data
        ' leaves the stored entity data unchanged.
        If DaTab.Columns.Count > 0 AndAlso DaTab.Rows.Count > 0 Then
          Dim DatKey As String = EntityData.DataTableKey(DaTab.TableName)
          EntityData.SetDataTable(DatKey, DaTab)
        End If

      End If

      ' Each node coordinate becomes a GeoMarker carrying the node name, placed on a grey layer.
      If CrdDic.Count > 0 Then
        Dim LayCrd As ObjectId = LayerAdd(ActDbs, "EPA-SWMM-COORDINATES", 8)
        For Each CrdKvp As KeyValuePair(Of String, Point3d) In CrdDic
          Dim MrkObj As ObjectId = GeoMarker.Add(New GeoMarker.MarkerData With {.InsPnt = CrdKvp.Value, .TxtStr = CrdKvp.Key, .NotStr = ""})
          Dim MrkEnt As Entity = MrkObj.GetObject(OpenMode.ForWrite)
          MrkEnt.LayerId = LayCrd
        Next
      End If

      ' Conduits need node coordinates. Each end name is looked up directly in CrdDic with no
      ' presence check.
      If ConDic.Count > 0 AndAlso CrdDic.Count > 0 Then

        Dim CtxSiz As Double = GenStrings.ToDouble(ConSiz.Text)
        Dim LayCon As ObjectId = LayerAdd(ActDbs, "EPA-SWMM-CONDUITS", 8)
        Dim TxtStl As TextStyleTableRecord = ActDbs.Textstyle.GetObject(OpenMode.ForRead)

        For Each ConKvp As KeyValuePair(Of String, GenStrings.StringPair) In ConDic

          Dim CurGrp As New List(Of ObjectId)
          Dim ConAry As New List(Of Point3d)
          ' The path runs from the start node, through any [VERTICES] points in file order, to the
          ' end node.
          ConAry.Add(CrdDic(ConKvp.Value.Item1))

          If VtxDic.ContainsKey(ConKvp.Key) Then
            For Each VtxPnt As Point3d In VtxDic(ConKvp.Key)
              ConAry.Add(VtxPnt)
            Next
          End If

          ConAry.Add(CrdDic(ConKvp.Value.Item2))

          Dim CtxSeg As Polyline = AddLwPolyline(MspRec, ConAry, Nothing)
          CtxSeg.LayerId = LayCon
          CurGrp.Add(CtxSeg.ObjectId)

          ' The label is placed at the midpoint of the chord between the two end points, not along
          ' the bent path.
          Dim LabPnt As Point3d = HalfWayTo(CtxSeg.StartPoint, CtxSeg.EndPoint)
          Dim LabRad As Double = AngleMath(CtxSeg.StartPoint, CtxSeg.EndPoint)

          ' Angles past vertical are turned half a revolution so the text never reads upside down.
          ' An angle of 3π/4 (135°) becomes 7π/4 (315°).
          If LabRad > Math.PI / 2 AndAlso LabRad <= Math.PI * 3 / 2 Then LabRad += Math.PI

          Dim ConTxt As MText = AddMtext(MspRec, LabPnt, LabRad, AttachmentPoint.MiddleCenter, ConKvp.Key).GetObject(OpenMode.ForWrite)
          ConTxt.TextHeight = CtxSiz
          ' The background mask hides the line behind the label. A scale of 1.1 adds a small
          ' margin around the text.
          ConTxt.BackgroundFill = True
          ConTxt.BackgroundScaleFactor = 1.1
          ConTxt.UseBackgroundColor = True
          ConTxt.LayerId = LayCon
          ' The label follows the annotative setting of the drawing's current text style.
          ConTxt.Annotative = TxtStl.Annotative
          CurGrp.Add(ConTxt.ObjectId)

          ' An anonymous group ties each conduit to its label so they are selected and moved
          ' together.
          Dim CtxGrp As Group = GroupAddAnon("")
          AddObjectIds(CtxGrp, CurGrp.ToArray)

        Next
      End If

      If SymDic.Count > 0 Then
        Dim LaySym As ObjectId = LayerAdd(ActDbs, "EPA-SWMM-SYMBOLS", 8)
        For Each SymKvp As KeyValuePair(Of String, Point3d) In SymDic
          Dim MrkObj As ObjectId = GeoMarker.Add(New GeoMarker.MarkerData With {.InsPnt = SymKvp.Value, .TxtStr = SymKvp.Key, .NotStr = ""})
          Dim MrkEnt As Entity = MrkObj.GetObject(OpenMode.ForWrite)
          MrkEnt.LayerId = LaySym
        Next
      End If

      ' Nothing is kept unless every section draws without error, because all entities share this
      ' one transaction.
      SubTrn.Commit()
    End Using

    Close()

  End Sub

  '''<summary>Cancel Button Click Event</summary>
  Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
    Close()
  End Sub

  Private Sub FilSel_Click(sender As Object, e As EventArgs) Handles FilSel.Click
    Using FilDlg As New OpenFileDialog
      FilDlg.Filter = "EPA SWMM Input File (*.inp)|*.inp"
      FilDlg.Title = "Select Input File"
      Dim DlgRes As DialogResult = FilDlg.ShowDialog
      If DlgRes = Windows.Forms.DialogResult.OK Then

        ' All parse state and grid contents are reset first, so loading a second file does not
        ' merge with the first.
        ConDic.Clear()
        CrdDic.Clear()
        SymDic.Clear()
        GonDic.Clear()
        VtxDic.Clear()
        DasDic.Clear()
        CatGrd.Rows.Clear()
        FldLst.Items.Clear()
        TblLst.Items.Clear()
        CatGrd.Columns.Clear()
        DatSet.Tables.Clear()

        Dim StrBeg As Date = Now
        Cursor = Cursors.WaitCursor
        DatSet.DataSetName = IO.Path.GetFileNameWithoutExtension(FilDlg.FileName)

        EchoString(ActEdt, "DS> Reading SWMM Input File ... ", False)
        GenSystem.DoEvents()

        Using IptFil As New IO.FileStream(FilDlg.FileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
          Using IptStr As New IO.StreamReader(IptFil)

            Dim Point As Point3d = Nothing
            Dim RecTyp As String = ""
            Dim DatAry As List(Of String)
            Dim InpLin As String = ""
            ' Only these three sections are read as tables. Coordinates, polygons, symbols and
            ' vertices are read line by line into the dictionaries.
            Dim GrpVar() As String = {"[CONDUITS]", "[JUNCTIONS]", "[SUBCATCHMENTS]"}
            Dim ParAry As New List(Of String)(GrpVar)

            Do While IptStr.Peek >= 0
              InpLin = IptStr.ReadLine.Trim.Replace(vbTab, " ")

              If GenStrings.IsInvalid(InpLin) Then
                ' A line that GenStrings.IsInvalid rejects ends the current section, so later data
                ' lines are ignored until the next header.
                RecTyp = ""
              Else
                If InpLin.StartsWith("[") And InpLin.EndsWith("]") Then
                  RecTyp = InpLin.ToUpper
                  If ParAry.Contains(RecTyp) Then

                    Dim ColAry As New List(Of String)
                    ' Header comment lines are collected up to and including the ";;-" dash line.
                    ' The runs of dashes give the column widths and the text above them gives the
                    ' names.
                    Do While Not InpLin.StartsWith(";;-")
                      InpLin = IptStr.ReadLine.Trim.Replace(vbTab, " ")
                      ColAry.Add(InpLin.Replace(";;", ""))
                    Loop

                    Dim ColLin As String = ColAry(ColAry.Count - 1)

                    Dim DatNams As New List(Of String)(ColLin.Split(" "))
                    Dim TblNam As String = RecTyp.Replace("[", "").Replace("]", "")
                    Dim DatTab As DataTable = DatSet.Tables.Add(TblNam)
                    ColAry.RemoveAt(ColAry.Count - 1)

                    Dim StrIdx As Integer = 0
                    Dim StpIdx As Integer = 0

                    ' Each dash run marks a fixed-width slice, one character wider for the
                    ' separator. Slices from every header line are joined, so "Inlet" above "Node"
                    ' yields "InletNode". For a first run of 14 dashes, characters 0–14 are read
                    ' and the next slice starts at 15.
                    For Each FldNam As String In DatNams
                      Dim StrFld As String = ""
                      StpIdx = StrIdx + FldNam.Length
                      For Each RawStr As String In ColAry
                        If StpIdx < RawStr.Length Then
                          StrFld += RawStr.Substring(StrIdx, StpIdx - StrIdx + 1).Trim
                        ElseIf StrIdx < RawStr.Length Then
                          StrFld += RawStr.Substring(StrIdx).Trim
                        End If
                      Next
                      StrFld = GenStrings.StripSpaces(StrFld)
                      ' Node, gage and name columns are text. Every other column is typed Double,
                      ' so each data value in it must convert to a number.
                      Select Case StrFld.ToUpper
                        Case "NAME", "FROMNODE", "INLETNODE", "OUTLET", "OUTLETNODE", "TONODE", "RAINGAGE"
                          DatTab.Columns.Add(StrFld, GetType(String))
                        Case Else
                          DatTab.Columns.Add(StrFld, GetType(Double))
                      End Select
                      If RecTyp = "[SUBCATCHMENTS]" Then FldLst.Items.Add(StrFld)
                      StrIdx += FldNam.Length + 1
                    Next

                    ' Data lines fill row columns by position until a line that
                    ' GenStrings.IsInvalid rejects, skipping ";" comments. ConDic.Add and
                    ' DasDic.Add reject a repeated object name.
                    Do
                      InpLin = IptStr.ReadLine.Trim.Replace(vbTab, " ")
                      If GenStrings.IsValid(InpLin) AndAlso Not InpLin.StartsWith(";") Then
                        Dim DatLin As String = GenStrings.StripDouble(InpLin)
                        Dim DatRef As New List(Of String)(DatLin.Split(" "))
                        DatAry = GenStrings.Trimmed(DatRef)
                        Dim DatRow As DataRow = DatTab.Rows.Add()
                        For I As Integer = 0 To DatAry.Count - 1
                          DatRow(I) = DatAry(I)
                        Next
                        If RecTyp = "[CONDUITS]" Then
                          Dim FrmTo As New GenStrings.StringPair
                          If DatTab.Columns.Contains("FromNode") Then
                            FrmTo.Item1 = DatRow.Item("FromNode")
                          ElseIf DatTab.Columns.Contains("InletNode") Then
                            FrmTo.Item1 = DatRow.Item("InletNode")
                          End If
                          If DatTab.Columns.Contains("ToNode") Then
                            FrmTo.Item2 = DatRow.Item("ToNode")
                          ElseIf DatTab.Columns.Contains("OutletNode") Then
                            FrmTo.Item2 = DatRow.Item("OutletNode")
                          End If
                          ConDic.Add(DatAry(0), FrmTo)
                        ElseIf RecTyp = "[SUBCATCHMENTS]" Then
                          DasDic.Add(DatRow.Item(0), DatRow(2))
                        End If
                      End If
                    Loop Until GenStrings.IsInvalid(InpLin)
                    TblLst.Items.Add(TblNam)
                  End If
                ElseIf Not InpLin.StartsWith(";") Then
                  If RecTyp = "[COORDINATES]" Then
                    Dim DatLin As String = GenStrings.StripDouble(InpLin)
                    Dim DatRef As New List(Of String)(DatLin.Split(" "))
                    DatAry = GenStrings.Trimmed(DatRef)
                    ' Column 0 is the object name, and columns 1 and 2 are X and Y. Z is always
                    ' zero.
                    Point = New Point3d(GenStrings.ToDouble(DatAry(1)), GenStrings.ToDouble(DatAry(2)), 0)
                    ' Only the first coordinate given for a node is kept.
                    If Not CrdDic.ContainsKey(DatAry(0)) Then CrdDic.Add(DatAry(0), Point)
                  ElseIf RecTyp = "[POLYGONS]" Then
                    Dim DatLin As String = GenStrings.StripDouble(InpLin)
                    Dim DatRef As New List(Of String)(DatLin.Split(" "))
                    DatAry = GenStrings.Trimmed(DatRef)
                    Point = New Point3d(GenStrings.ToDouble(DatAry(1)), GenStrings.ToDouble(DatAry(2)), 0)
                    If Not GonDic.ContainsKey(DatAry(0)) Then GonDic.Add(DatAry(0), New List(Of Point3d))
                    If Not GonDic(DatAry(0)).Contains(Point) Then GonDic(DatAry(0)).Add(Point)
                  ElseIf RecTyp = "[SYMBOLS]" Then
                    Dim DatLin As String = GenStrings.StripDouble(InpLin)
                    Dim DatRef As New List(Of String)(DatLin.Split(" "))
                    DatAry = GenStrings.Trimmed(DatRef)
                    Point = New Point3d(GenStrings.ToDouble(DatAry(1)), GenStrings.ToDouble(DatAry(2)), 0)
                    If Not SymDic.ContainsKey(DatAry(0)) Then SymDic.Add(DatAry(0), Point)
                  ElseIf RecTyp = "[VERTICES]" Then
                    Dim DatLin As String = GenStrings.StripDouble(InpLin)
                    Dim DatRef As New List(Of String)(DatLin.Split(" "))
                    DatAry = GenStrings.Trimmed(DatRef)
                    Point = New Point3d(GenStrings.ToDouble(DatAry(1)), GenStrings.ToDouble(DatAry(2)), 0)
                    If Not VtxDic.ContainsKey(DatAry(0)) Then VtxDic.Add(DatAry(0), New List(Of Point3d))
                    If Not VtxDic(DatAry(0)).Contains(Point) Then VtxDic(DatAry(0)).Add(Point)
                  End If
                End If
              End If
            Loop
            IptStr.Close()
          End Using
          IptFil.Close()

        End Using

        ' The echo reports the elapsed read time in seconds.
        EchoString(ActEdt, "DS> Reading SWMM Input File ... " & Now.Subtract(StrBeg).TotalSeconds.ToString("0.0000 Seconds"), True)
        GenSystem.DoEvents()

        FilNam.Text = FilDlg.FileName
        ' Selecting SUBCATCHMENTS by text shows that table in the grid through
        ' TblLst_SelectedIndexChanged when the list holds the name.
        TblLst.Text = "SUBCATCHMENTS"

        Cursor = Cursors.Default
        Accept.Enabled = True

      End If

    End Using

  End Sub

  ''' <summary>
  ''' Inserts the selected field into the label template at the caret. This is done through the
  ''' clipboard, so the user's clipboard contents are replaced.
  ''' </summary>
  Private Sub FldIns_Click(sender As Object, e As EventArgs) Handles FldIns.Click

    Dim FldVal As String = "<" & FldLst.Text & ">"

    ' The brackets remain after substitution, so "[<Area>]" becomes "[4.2]" in the label.
    My.Computer.Clipboard.SetText("[" & FldVal & "]")
    LabTpl.Focus()
    LabTpl.Paste()
  End Sub

  Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
    ' These settings are read back in MainForm_Load under the same key names.
    RegPutValue("MapWorks", ObjKey, "AliOpt", AliLst.SelectedIndex)
    RegPutValue("MapWorks", ObjKey, "CatSiz", CatSiz.Text)
    RegPutValue("MapWorks", ObjKey, "ConSiz", ConSiz.Text)
    RegPutValue("MapWorks", ObjKey, "LabTpl", LabTpl.Text)

  End Sub

  Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    If DarkTheme(ActEdt) Then Call SetDark(Me, AppUseBlu)

    ' The defaults apply on first use: a two-line Name/Area template, MiddleCenter alignment, a
    ' polygon text size of 50 and a conduit text size of 20.
    LabTpl.Text = RegGetValue("MapWorks", ObjKey, "LabTpl", "<Name>" & vbCrLf & "<Area>")
    AliLst.SelectedIndex = RegGetValue("MapWorks", ObjKey, "AliOpt", 4)
    CatSiz.Text = RegGetValue("MapWorks", ObjKey, "CatSiz", "50.0")
    ConSiz.Text = RegGetValue("MapWorks", ObjKey, "ConSiz", "20.0")

    DrwGeo = New List(Of String)({"AcDbPolyline"})
  End Sub

  Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
    ShowHelp(ActEdt, ObjKey)
  End Sub

  Private Sub TblLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TblLst.SelectedIndexChanged

    ' The grid is rebuilt from the DataSet table whose name matches the selected text.
    Call FillFromData(CatGrd, DatSet.Tables(TblLst.Text))
    CatGrd.AutoResizeColumns()
    CatGrd.AllowUserToAddRows = False
    ' The caption shows the table name in proper case, such as "Subcatchments:".
    TblLbl.Text = GenStrings.ToCase(TblLst.Text, GenStrings.CaseMethod.ProperCase) & ":"
  End Sub

  Private Sub TbrBro_Click(sender As Object, e As EventArgs) Handles TbrBro.Click
    ' Each toolbar button hands the current grid to a shared export routine.
    Call SendToBrowser(CatGrd)
  End Sub

  Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
    Call SendToClipboard(CatGrd)
  End Sub

  Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
    Call GenDataGrid.SendToExcel(CatGrd, False)
  End Sub

  Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
    Call SendToFile(CatGrd)
  End Sub

  Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
    Call SendToTable(CatGrd)
  End Sub

  Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
    Call GenDataGrid.SendToWord(CatGrd, False)
  End Sub

End Class
