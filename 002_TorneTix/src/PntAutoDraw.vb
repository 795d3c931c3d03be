' Turns survey points into AutoCAD linework and symbol blocks, driven by a grid in which each row
' maps a description code to drawing settings. Accept_Click loads the points from a point group or
' a coordinate file. One of several description-parsing schemes, chosen by the PrcMth text, then
' fills a dictionary whose values read "gridRow¦closureLetter¦pointList". Each entry becomes a
' polyline, 3D polyline or spline using its grid row's layer, colour and linetype, and points
' whose description holds a row code get that row's block symbol. New entities are stamped with
' XData under AppNam, so a later run with DelOld checked can erase them first. The grid is read
' from and written to a ¦-delimited control file, and form options are kept in the registry
' between sessions.
Imports System.Windows.Forms
Imports System.Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.IO
Imports DotNetSupp

Public Class PntAutoDraw
  ''' <summary>
  ''' Registered application name used both to stamp XData on created entities and to select those
  ''' entities for erasure on a later run; changing it orphans earlier drawings' linework from
  ''' DelOld.
  ''' </summary>
  Dim AppNam As String = "DSMW_AUTODRAW"
  ''' <summary>
  ''' Registry subkey for the saved form options, also passed as the help topic key.
  ''' </summary>
  Dim ObjKey As String = "PntDrwAut"

  ''' <summary>
  ''' Everything runs inside one transaction that is committed only after every entity has been
  ''' built. Leaving the Using block by the empty-list path or by an exception disposes it
  ''' uncommitted, so the drawing is left unchanged.
  ''' </summary>
  Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
    ' PntChk marks an arc whose "{" has been written and whose "}" is still pending; PrtChk marks
    ' an open line string in the TGO branch. Both are shared by all branches, and their values
    ' carry across points and grid rows until a branch assigns them.
    Dim PntChk, PrtChk As Boolean
    Using AcTrn As Transaction = ActDbs.TransactionManager.StartTransaction
      ' Model space is opened for write once, and every polyline, spline and block reference below
      ' is appended to it.
      Dim AcBlk As BlockTableRecord = ModelSpace(ActDbs, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

      Dim PntLst As New List(Of SurveyPoint)

      ' Group mode takes the point group named in the combo box; file mode reads the file only
      ' when its path text is valid. Otherwise the list stays empty and the "No Points Defined"
      ' message is shown.
      If OptGrp.Checked Then
        PntLst = Points.GetGroup(GrpLst.Text)
      ElseIf OptFil.Checked = True And GenStrings.IsValid(SvyFil.Text) Then
        PntLst = PointSupport.PntFileRead(SvyFil.Text)
      End If

      If PntLst.Count > 0 Then

        Dim EntLst As New List(Of ObjectId)
        Dim PrgCtr As Integer = 0
        ' Keys name one line string each. CS, Generic and TGO use counter-prefixed keys such as
        ' "00003¦FL", EP uses "CODE-number", and FBK and SDMS use the code itself. The value is
        ' "row¦class¦points", where the row indexes WrkGrd, the class is O, C or B, and the points
        ' are comma-separated point numbers. A run of points wrapped as "{a,b,c}" marks an arc.
        Dim EntDic As Dictionary(Of String, String)

        EntDic = New Dictionary(Of String, String)

        ' DoEvents lets the wait cursor repaint before the long parse and draw pass.
        Me.Cursor = Cursors.WaitCursor
        GenSystem.DoEvents()

        ' CS style splits descriptions on single spaces and compares whole tokens, so code "FL"
        ' does not match "FL1".
        If PrcMth.Text = "CS Style Coding" Then
          ' First pass: any point whose description has an "NE" token gets its elevation set to
          ' zero before any line string is built.
          For Idx As Integer = 0 To PntLst.Count - 1
            If GenStrings.IsValid(PntLst(Idx).RawDescription) Then
              Dim Itm As String = PntLst(Idx).RawDescription.Trim.ToUpper
              Dim Prt As List(Of String) = New List(Of String)(Itm.Split(" "))
              If Prt.Contains("NE") Then
                PntLst(Idx).Elevation = 0
              End If
            End If
          Next

          Dim PrtKey, PrtCls, PrtTyp, ChnLst As String
          Dim ChnStr As String

          ' The progress range equals the number of rows the loop visits, because the loop stops
          ' at Count - 2 and leaves out the grid's last row, as the save routine also does.
          SupExtEditor.ProgressInit(ActEdt, "Evaluating:", WrkGrd.Rows.Count - 1)

          For RowNum As Integer = 0 To WrkGrd.Rows.Count - 2
            If WrkGrd("ColTog", RowNum).Value = True Then
              ' The class is seeded with "N" and then overwritten by the row's Close column; CLO
              ' or RECT tokens on a matched point can override it below.
              PrtCls = "N"
              PrtTyp = ""
              ChnLst = ""
              PrtKey = WrkGrd("ColCod", RowNum).Value.ToString.ToUpper
              PrtCls = WrkGrd("ColCls", RowNum).Value.ToString.ToUpper
              ' Key example: with PrgCtr = 3 and code "FL" the key is "00003¦FL". PrgCtr rises
              ' only when an entry is stored, so keys never collide.
              PrtTyp = PrgCtr.ToString("00000") & "¦" & PrtKey
              If GenStrings.IsValid(WrkGrd("ColDrw", RowNum).Value.ToString) Then
                ' Points are scanned in list order, so the line string follows the order of the
                ' point source, not point numbers.
                For PntIdx As Integer = 0 To PntLst.Count - 1
                  Dim ChnPnt As SurveyPoint = PntLst(PntIdx)
                  If GenStrings.IsValid(ChnPnt.RawDescription) Then
                    Dim ChnItm As String = ChnPnt.RawDescription.Trim.ToUpper
                    Dim ChnPrt As List(Of String) = New List(Of String)(ChnItm.Split(" "))
                    If ChnPrt.Contains(PrtKey) Then
                      ChnStr = ChnPnt.Point
                      ' A "CLO" token on any matched point makes the whole string closed; "RECT"
                      ' makes it a building close (B), resolved later by PolyBldgClose.
                      If ChnPrt.Contains("CLO") Then
                        PrtCls = "C"
                      ElseIf ChnPrt.Contains("RECT") Then
                        PrtCls = "B"
                      End If
                      ' "PT" ends an open arc by suffixing "}". When the same point also has "PC"
                      ' (a compound curve), the closed copy is written here and the same number is
                      ' reopened below. Example: an open arc "{118,119" plus point 120 marked "PT
                      ' PC" yields "{118,119,120},{120".
                      If ChnPrt.Contains("PT") Then
                        If PntChk Then
                          ChnStr &= "}"
                          If ChnPrt.Contains("PC") Then
                            ChnLst &= ("," & ChnStr)
                            ChnStr = ChnStr.Replace("{", "").Replace("}", "")
                          End If
                          PntChk = False
                        End If
                      End If
                      ' "PC" opens an arc by prefixing "{" to this point, unless an arc is already
                      ' open.
                      If ChnPrt.Contains("PC") AndAlso Not PntChk Then
                        ChnStr = "{" & ChnStr
                        PntChk = True
                      End If
                      ChnLst &= IIf(GenStrings.IsValid(ChnLst), ",", "")
                      ChnLst &= ChnStr
                    End If
                  End If
                Next

                ' Only rows that matched at least one point are stored. Substring(0, 1) reduces
                ' Open, Close and BClose to O, C and B.
                If GenStrings.IsValid(ChnLst) Then
                  EntDic.Add(PrtTyp, RowNum.ToString & "¦" & PrtCls.Substring(0, 1) & "¦" & ChnLst)
                  PrgCtr += 1
                End If
              End If
            End If
            ' Progress advances once per visited row, whether or not the row is enabled.
            SupExtEditor.ProgressBump(ActEdt)
          Next

          SupExtEditor.ProgressStop(ActEdt)
        ElseIf PrcMth.Text = "EP Style Coding" Then
          ' Prvopt is the point number most recently appended to any string, across all codes.
          ' OptLst holds finished strings, OptDup holds strings that received points after
          ' finishing, and OptUse holds every string created.
          Dim Prvopt As String
          Dim OptLst As List(Of String)
          Dim OptDup As List(Of String)
          Dim OptUse As List(Of String)

          Prvopt = ""
          OptDup = New List(Of String)
          OptLst = New List(Of String)
          OptUse = New List(Of String)

          For RowNum As Integer = 0 To WrkGrd.Rows.Count - 2
            If WrkGrd("ColTog", RowNum).Value = True AndAlso GenStrings.IsValid(WrkGrd("ColDrw", RowNum).Value.ToString) Then
              Dim PrtCls = WrkGrd("ColCls", RowNum).Value.ToString.Substring(0, 1)
              ' Dots are removed from the grid code, so a row code "FL." still matches the first
              ' part of "FL.1".
              Dim PrtOpt = WrkGrd("ColCod", RowNum).Value.ToString.ToUpper.Replace(".", "")
              For Each ChnPnt As SurveyPoint In PntLst
                ' The suffix characters are stripped before splitting, but the suffix tests
                ' further down read the unmodified RawDescription.
                Dim PrtDes As String = ChnPnt.RawDescription
                If GenStrings.IsValid(PrtDes) Then
                  'Remove special characters
                  PrtDes = GenStrings.RemoveChars(PrtDes, "+-!/")

                  'Split the description and extract
                  Dim PrtOpts As List(Of String)
                  PrtOpts = New List(Of String)(PrtDes.ToUpper.Split("."))

                  ' At least one string number must follow the code; a bare "FL" adds the point to
                  ' nothing.
                  If PrtOpts(0).Equals(PrtOpt.ToUpper) AndAlso PrtOpts.Count > 1 Then
                    For Counter As Integer = 1 To PrtOpts.Count - 1
                      PrtOpts(Counter) = GenStrings.StripNonNumber(PrtOpts(Counter), True)
                    Next

                    ' StripNonNumber has already reduced each string-number part to digits, so
                    ' "1a" and "1" name the same string.
                    For OptIdx As Integer = 1 To PrtOpts.Count - 1
                      Dim UsrOpt As String
                      UsrOpt = PrtOpt & "-" & PrtOpts(OptIdx)

                      ' Once a string has been finished by "+" or "!", later points with the same
                      ' key are only counted as duplicates and are not appended.
                      If Not OptLst.Contains(UsrOpt) Then
                        Dim PntChn As String = ChnPnt.Point.ToString
                        ' A new string starts as "row¦class¦". The EndsWith("¦") test keeps the
                        ' first point free of a leading comma.
                        If Not EntDic.ContainsKey(UsrOpt) Then
                          EntDic.Add(UsrOpt, RowNum.ToString & "¦" & PrtCls & "¦")
                          OptUse.Add(UsrOpt)
                        End If
                        If Not EntDic.Item(UsrOpt).EndsWith("¦") Then EntDic.Item(UsrOpt) &= ","
                        EntDic.Item(UsrOpt) &= PntChn
                        ' An arc opened by the previous "-" point ends at this point. Example: A
                        ' plain, B "-", C plain gives "{A,B,C}", an arc from A through B to C.
                        If PntChk Then EntDic.Item(UsrOpt) &= "}" : PntChk = False
                        ' A "-" point normally reopens its previous point with "{". If the string
                        ' now ends "},B" (the last arc just closed and B is "-"), B becomes
                        ' "{Prvopt,B" instead. Example: "{A,B,C},D" with D "-" becomes
                        ' "{A,B,C},{C,D", so consecutive arcs share C.
                        If ChnPnt.RawDescription.EndsWith("-") Then
                          If EntDic.Item(UsrOpt).EndsWith("}," & PntChn) Then
                            EntDic.Item(UsrOpt) = PrefixLastItem(EntDic.Item(UsrOpt), PntChn, ("{" & Prvopt & ","))
                          Else
                            EntDic.Item(UsrOpt) = PrefixLastItem(EntDic.Item(UsrOpt), Prvopt, "{")
                          End If
                          PntChk = True
                        End If

                        If ChnPnt.RawDescription.EndsWith("+") Then
                          ' "+" turns the class segment into C. Example: "3¦O¦10,11" becomes
                          ' "3¦C¦10,11".
                          EntDic.Item(UsrOpt) = EntDic.Item(UsrOpt).Replace("¦" + PrtCls + "¦", "¦C¦")
                          GenStrings.CheckAdd(OptLst, UsrOpt)
                        ElseIf ChnPnt.RawDescription.EndsWith("!") Then
                          GenStrings.CheckAdd(OptLst, UsrOpt)
                        End If

                        Prvopt = PntChn
                      Else
                        GenStrings.CheckAdd(OptDup, UsrOpt)
                      End If
                    Next
                  End If
                End If
              Next
            End If
          Next

          ' The used and duplicate key lists are echoed to the command line only when some string
          ' received points after it was finished.
          If OptDup.Count > 0 Then
            OptUse.Sort()
            OptDup.Sort()
            SupExtEditor.EchoString(ActEdt, vbNewLine & "DS> Used: " & GenStrings.Joined(OptUse, ", "), True)
            SupExtEditor.EchoString(ActEdt, vbNewLine & "DS> Dups: " & GenStrings.Joined(OptDup, ", "), True)
          End If
        ElseIf PrcMth.Text = "FBK Style Coding" Then
          Dim LnwVal, LcsCod, CrdStr, PrtTyp, LcsIdx As String
          Dim LcsCnt, CsrNdx, ChnLen As Integer
          Dim EntLvl As String
          PrtTyp = ""
          CrdStr = ""
          LcsIdx = ""
          CsrNdx = 0
          LcsCnt = 0
          ChnLen = 0
          EntLvl = "O"
          PntChk = False

          For PrtNdx As Integer = 0 To PntLst.Count - 1
            Dim ChnPnt As SurveyPoint = PntLst(PrtNdx)
            If GenStrings.IsValid(ChnPnt.RawDescription) Then
              ' One Replace pass turns each pair of spaces into one before splitting on spaces.
              Dim ChnItm As String = ChnPnt.RawDescription.Replace("  ", " ")
              Dim ChnOpt As List(Of String) = New List(Of String)(ChnItm.Split(" "))
              ' "C3" starts a three-point arc at this point. "MCS" starts an arc whose length runs
              ' to the next point carrying "MCE", inclusive. Example: MCS at index 10 and MCE at
              ' index 14 give ChnLen = 5.
              If ChnOpt.Contains("C3") Then
                PntChk = True : LcsCnt = 1 : ChnLen = 3
              ElseIf ChnOpt.Contains("MCS") Then
                PntChk = True : LcsCnt = 1
                For CsrRng As Integer = PrtNdx To PntLst.Count - 1
                  Dim ChnRng As List(Of String) = New List(Of String)(PntLst(CsrRng).RawDescription.Split(" "))
                  If ChnRng.Contains("MCE") Then
                    ChnLen = CsrRng - PrtNdx + 1 : Exit For
                  End If
                Next
              End If
              ' Rows are visited in grid order for every point, and the Exit For below stops at
              ' the first token that matches each row.
              For PtnNdx As Integer = 0 To WrkGrd.Rows.Count - 2
                If WrkGrd("ColTog", PtnNdx).Value = True Then
                  EntLvl = WrkGrd("ColCls", PtnNdx).Value.ToString.Substring(0, 1)
                  LnwVal = WrkGrd("ColCod", PtnNdx).Value.ToString.ToUpper
                  If GenStrings.IsValid(WrkGrd("ColDrw", PtnNdx).Value.ToString.ToUpper) Then
                    For Each LcsCod In ChnOpt
                      ' The grid code is used as a VB Like pattern, so wildcards such as "FL*" or
                      ' "FL#" work. Each distinct matching token, such as "FL1" and "FL2", becomes
                      ' its own string.
                      If LcsCod Like LnwVal Then
                        CrdStr = ChnPnt.Point
                        ' Arc counting example for C3 (ChnLen = 3): the first match gets "{p1" and
                        ' LcsCnt becomes 2, the second raises it to 3, and the third gets "p3}"
                        ' and clears PntChk. The count advances per matched row, not per point.
                        If PntChk Then
                          If LcsCnt = 1 Then
                            CrdStr = "{" & CrdStr
                            LcsCnt += 1
                          ElseIf LcsCnt = ChnLen Then
                            CrdStr &= "}"
                            PntChk = False
                          Else
                            LcsCnt += 1
                          End If
                        End If
                        ' An existing string is extended as old value, comma, new point; PrtTyp is
                        ' reused here as scratch.
                        If EntDic.ContainsKey(LcsCod) Then
                          PrtTyp = EntDic.Item(LcsCod)
                          CrdStr = PrtTyp & "," & CrdStr
                          EntDic.Item(LcsCod) = CrdStr
                          LcsIdx = LcsCod
                        Else
                          ' LcsIdx remembers the last string touched, which the "C" token below
                          ' acts on.
                          LcsIdx = LcsCod
                          EntDic.Add(LcsCod, PtnNdx.ToString & "¦" & EntLvl & "¦" & CrdStr)
                        End If
                        Exit For
                      End If
                    Next
                  End If
                End If
              Next

              ' A "C" token closes the most recently extended string, even when this point matched
              ' no row. Its class segment is swapped: "4¦O¦1,2,3" becomes "4¦C¦1,2,3".
              If ChnOpt.Contains("C") Then
                If GenStrings.IsValid(LcsIdx) Then
                  PrtTyp = EntDic.Item(LcsIdx)
                  EntDic.Remove(LcsIdx)
                  CrdStr = PrtTyp.Replace("¦" & PrtTyp.Split("¦")(1) & "¦", "¦C¦")
                  EntDic.Add(LcsIdx, CrdStr)
                End If
              End If
            End If
          Next
        ElseIf PrcMth.Text = "Generic Connect" Then
          Dim LnwVal, EntLvl, PrtTyp, ChnLst, ChnStr As String
          For PtnNdx As Integer = 0 To WrkGrd.Rows.Count - 2
            If WrkGrd("ColTog", PtnNdx).Value = True Then
              EntLvl = ""
              PrtTyp = ""
              ChnLst = ""
              LnwVal = WrkGrd("ColCod", PtnNdx).Value.ToString.ToUpper
              EntLvl = WrkGrd("ColCls", PtnNdx).Value.ToString.ToUpper
              PrtTyp = PrgCtr.ToString("00000") & "¦" & LnwVal
              If GenStrings.IsValid(WrkGrd("ColDrw", PtnNdx).Value.ToString) Then
                For ChnNdx As Integer = 0 To PntLst.Count - 1
                  Dim ChnPnt As SurveyPoint = PntLst(ChnNdx)
                  If GenStrings.IsValid(ChnPnt.RawDescription) Then
                    Dim ChnItm As String = ChnPnt.RawDescription.Trim.ToUpper
                    Dim ChnOpt As List(Of String) = New List(Of String)(ChnItm.Split(" "))
                    If ChnOpt.Contains(LnwVal) Then
                      ChnStr = ChnPnt.Point
                      ChnLst &= IIf(GenStrings.IsValid(ChnLst), ",", "")
                      ChnLst &= ChnStr
                    End If
                  End If
                Next

                If GenStrings.IsValid(ChnLst) Then
                  EntDic.Add(PrtTyp, PtnNdx.ToString & "¦" & EntLvl.Substring(0, 1) & "¦" & ChnLst)
                  PrgCtr += 1
                End If
              End If
            End If
          Next
        ElseIf PrcMth.Text = "SDMS Figure Code" Then
          ' SDMS needs the survey file path even in group mode, because figure lines are read from
          ' that file.
          If GenStrings.IsValid(SvyFil.Text) Then
            Dim FigCdg As String = ""
            Points.Add(PntLst, True, "")
            ' This local dictionary hides the form's GrpLst combo box inside this branch only. It
            ' maps each figure code to a comma-separated point list.
            Dim GrpLst As New Dictionary(Of String, String)
            For Each ChnPnt As SurveyPoint In PntLst
              Dim ChnOpt As Dictionary(Of String, String) = ChnPnt.Extended
              If ChnOpt IsNot Nothing AndAlso ChnOpt.Count > 0 Then
                ' An "FE" extended value replaces the point's description. An "FG" value appends
                ' the point to that figure's list.
                If ChnOpt.ContainsKey("FE") Then ChnPnt.RawDescription = ChnOpt.Item("FE")
                If ChnOpt.ContainsKey("FG") Then
                  FigCdg = ChnOpt.Item("FG")
                  If GenStrings.IsValid(FigCdg) Then
                    If Not GrpLst.ContainsKey(FigCdg) Then
                      GrpLst.Add(FigCdg, ChnPnt.Point)
                    Else
                      GrpLst.Item(FigCdg) &= "," & ChnPnt.Point
                    End If
                  End If
                End If
              End If
            Next

            Using TxtStr As StreamReader = New StreamReader(SvyFil.Text, Encoding.Default)
              Dim FilStr As String

              Do While TxtStr.Peek >= 0
                FilStr = TxtStr.ReadLine.Trim
                ' In the file, an "FE:" line sets the current figure, and each following "PL:"
                ' line's point ranges are expanded by RangeList and appended to that figure.
                If FilStr.StartsWith("FE:") Then
                  FigCdg = FilStr.Substring(3)
                ElseIf FilStr.StartsWith("PL:") Then
                  FilStr = FilStr.Substring(3)
                  Dim PntVal As List(Of String) = Points.RangeList(FilStr)
                  Dim AdcNum As String = Join(PntVal.ToArray, ",")
                  If Not GrpLst.ContainsKey(FigCdg) Then
                    GrpLst.Add(FigCdg, AdcNum)
                  Else
                    GrpLst.Item(FigCdg) &= "," & AdcNum
                  End If
                End If
              Loop

              TxtStr.Close()
            End Using

            ' Each figure finds the grid row with the same code for its drawing settings. Figures
            ' with no matching row get a new row.
            For Each UsrCdg As KeyValuePair(Of String, String) In GrpLst
              Dim PrtRow As Integer = -1
              For CtlNdx As Integer = 0 To WrkGrd.RowCount - 1
                If WrkGrd("ColCod", CtlNdx).Value = UsrCdg.Key Then
                  PrtRow = CtlNdx
                  Exit For
                End If
              Next

              'Setup Part
              If PrtRow = -1 Then
                ' The Z values of the figure's points decide the new row's Connect type: 2DPoly
                ' when GenDouble.IsFlat accepts them, else 3DPoly.
                Dim ChnZed As New List(Of Double)
                For Each PntLoc As String In Points.RangeList(UsrCdg.Value)
                  Dim PntIdx As Integer = PointList.IndexOf(PntLst, PntLoc)
                  If PntIdx > -1 Then
                    ChnZed.Add(PntLst.Item(PntIdx).Location.Z)
                  End If
                Next
                ' The eleven values follow the column order Toggle, Code, Symbol, Scale, Connect,
                ' Close, Flatten, Layer, Color, Linetype, Description.
                PrtRow = WrkGrd.Rows.Add(True, UsrCdg.Key, "", "", "", "Open", False, "", "", "", "")
                ' Connect is set after Add because the RowsAdded handler resets column 4 to
                ' "2DPoly" on every new row.
                WrkGrd("ColDrw", PrtRow).Value = IIf(GenDouble.IsFlat(ChnZed), "2DPoly", "3DPoly")
              End If
              ' SDMS figures are stored as open strings; the Close column is not consulted.
              EntDic.Add(UsrCdg.Key, CStr(PrtRow) & "¦O¦" & UsrCdg.Value)
              PrgCtr += 1
            Next
          Else
            MsgBox("Data File Not Found", vbExclamation, Me.Text)
          End If
        ElseIf PrcMth.Text = "TGO Style Coding" Then
          Dim LnwVal, PrtCls, PrtKey, ChnLst, ChnStr As String
          PntChk = False
          ChnStr = ""
          PrtCls = ""
          PrtKey = ""
          ChnLst = ""
          For PtnNdx As Integer = 0 To WrkGrd.Rows.Count - 2
            If WrkGrd("ColTog", PtnNdx).Value = True Then
              LnwVal = WrkGrd("ColCod", PtnNdx).Value.ToString.ToUpper
              PrtCls = WrkGrd("ColCls", PtnNdx).Value.ToString.ToUpper
              If GenStrings.IsValid(WrkGrd("ColDrw", PtnNdx).Value.ToString) Then
                For LcsNdx As Integer = 0 To PntLst.Count - 1
                  Dim ChnPnt As SurveyPoint = PntLst(LcsNdx)
                  If GenStrings.IsValid(ChnPnt.RawDescription) Then
                    Dim ChnItm As String = ChnPnt.RawDescription.Trim.ToUpper
                    Dim ChnClc As List(Of String) = New List(Of String)(ChnItm.Split(" "))
                    If ChnClc.Contains(LnwVal) Then
                      ' A fresh "S" while a string is open first stores that string, with any
                      ' pending arc closed, so a new key can start.
                      If PrtChk And ChnClc.Contains("S") AndAlso ChnClc.IndexOf("S") = ChnClc.IndexOf(LnwVal) + 1 Then

                        PrtChk = False
                        If PntChk And Not ChnLst.EndsWith("}") Then ChnLst &= "}"
                        If GenStrings.IsValid(ChnLst) Then
                          EntDic.Add(PrtKey, PtnNdx.ToString & "¦" & PrtCls.Substring(0, 1) & "¦" & ChnLst)
                        End If
                      End If

                      ' A new key such as "00007¦FL" is made here. PrgCtr rises at each start, so
                      ' keys stay unique even when a string is never stored.
                      If Not PrtChk AndAlso ChnClc.Contains("S") Then
                        PrtKey = PrgCtr.ToString("00000") & "¦" & LnwVal
                        ChnLst = ""
                        PntChk = False
                        PrtChk = True
                        PrgCtr += 1
                      End If

                      If PrtChk Then
                        ChnStr = ChnPnt.Point
                        ' "JTP" replaces the whole collected list with the token that follows it.
                        If ChnClc.Contains("JTP") Then
                          ChnLst = ChnClc(ChnClc.IndexOf("JTP") + 1)
                        End If
                        ' "SC" counts when it sits at most two positions after the code, or
                        ' anywhere before it, since the difference is then negative.
                        If ChnClc.Contains("SC") AndAlso ChnClc.IndexOf("SC") - ChnClc.IndexOf(LnwVal) <= 2 Then
                          ' When an arc is already open, or this point also ends one, the point
                          ' closes it first. Example: "{10,11" plus point 12 with SC gives
                          ' "{10,11,12},{12", so 12 ends one arc and starts the next.
                          If PntChk Or ChnClc.Contains("FC") Then
                            ChnLst &= "," & ChnStr & "}"
                          End If
                          If GenStrings.IsValid(ChnLst) Then
                            ChnLst &= IIf(GenStrings.IsValid(ChnLst), ",", "")
                          End If
                          ChnLst &= "{"
                          PntChk = True
                        End If
                        ' No comma is added after a "{" or an existing separator, which keeps the
                        ' point list free of empty items.
                        If Not ChnLst.EndsWith("¦") AndAlso Not ChnLst.EndsWith(",") AndAlso Not ChnLst.EndsWith("{") Then
                          ChnLst &= IIf(GenStrings.IsValid(ChnLst), ",", "")
                        End If
                        ChnLst &= ChnStr
                        If ChnClc.Contains("FC") Then
                          ChnLst &= "}" : PntChk = False
                        End If

                        ' "C" and "CR" store the string as closed (C) or building-closed (B),
                        ' regardless of the row's Close column.
                        If ChnClc.Contains("C") Then
                          If GenStrings.IsValid(ChnLst) Then
                            EntDic.Add(PrtKey, PtnNdx.ToString & "¦C¦" & ChnLst)
                          End If
                          PrtChk = False
                        End If
                        If ChnClc.Contains("CR") Then
                          If GenStrings.IsValid(ChnLst) Then
                            EntDic.Add(PrtKey, PtnNdx.ToString & "¦B¦" & ChnLst)
                          End If
                          PrtChk = False
                        End If
                        ' "F" immediately after the code ends the string with the row's own class.
                        If ChnClc.Contains("F") AndAlso ChnClc.IndexOf("F") = ChnClc.IndexOf(LnwVal) + 1 Then
                          If PntChk And Not ChnLst.EndsWith("}") Then ChnLst &= "}"
                          If GenStrings.IsValid(ChnLst) Then
                            EntDic.Add(PrtKey, PtnNdx.ToString & "¦" & PrtCls.Substring(0, 1) & "¦" & ChnLst)
                          End If
                          PrtChk = False
                        End If
                      End If
                    End If
                  End If
                Next
              End If

              ' A string still open when the row's points run out is stored, with any pending arc
              ' closed. PrtChk is then cleared, so strings never span rows.
              If PrtChk Then
                If PntChk And Not ChnLst.EndsWith("}") Then ChnLst &= "}"
                If GenStrings.IsValid(ChnLst) Then
                  EntDic.Add(PrtKey, PtnNdx.ToString & "¦" & PrtCls.Substring(0, 1) & "¦" & ChnLst)
                End If
              End If
              PrtChk = False
            End If
          Next
        End If

        ' Every entity in the drawing that carries XData for AppNam is erased before drawing. This
        ' happens in the same transaction, so the erase is undone if the later steps fail.
        If DelOld.Checked Then
          Dim ChnOpt As New List(Of TypedValue)
          ChnOpt.Add(New TypedValue(1001, AppNam))
          Dim PrtSel As New SelectionFilter(ChnOpt.ToArray)
          Dim PrtLst As PromptSelectionResult = ActEdt.SelectAll(PrtSel)
          If PrtLst.Value IsNot Nothing Then ObjectErase(ActDbs, New List(Of ObjectId)(PrtLst.Value.GetObjectIds))
        End If

        ' The MidOrd value is passed to ExtCircularArc.Points when arc edge points are generated
        ' for the EdgPts list.
        Dim MidVal As Double = GenStrings.ToDouble(Me.MidOrd.Text)
        For Each PrtLst As KeyValuePair(Of String, String) In EntDic
          Dim LnwLst, PrtKey, PrtCod, LyrTyp, LtyFlt, LyoPrt, LcsPrt, LtpPrt As String
          Dim PrtVal As List(Of String)
          Dim PrtIdx, ChnIdx As Integer
          Dim PrtClo As Boolean
          Dim ChnPts, EdgPts As List(Of Point3d)
          Dim ChnBlg As List(Of Double)

          LnwLst = PrtLst.Value
          ' Fields: [0] grid row used for all drawing settings, [1] class letter, [2] point list,
          ' possibly with arc braces.
          PrtVal = New List(Of String)(LnwLst.Split("¦"))

          'Create the key.
          PrtKey = GenDateTime.DateTimeKey(Nothing)

          PrtIdx = CInt(PrtVal(0)) : PrtCod = PrtVal(1)

          LyrTyp = WrkGrd("ColDrw", PrtIdx).Value.ToString.ToUpper
          ' Points are flattened to zero elevation when Flatten All is checked or the row's
          ' Flatten column is set.
          LtyFlt = IIf(FltAll.Checked, "Y", IIf((WrkGrd("ColFlt", PrtIdx).Value) = True, "Y", "N"))
          LyoPrt = WrkGrd("ColLay", PrtIdx).Value
          LcsPrt = WrkGrd("ColCol", PrtIdx).Value
          LtpPrt = WrkGrd("ColLtp", PrtIdx).Value

          ' Only class C closes here; class B is closed further down only if a building closing
          ' point can be found.
          PrtClo = IIf(PrtCod = "C", True, False)
          Dim ChnOpt As String = PrtVal(2)
          Dim PrtChn As List(Of String)
          PrtChn = New List(Of String)(ChnOpt.Split(","))

          If PrtChn.Count > 0 Then
            ChnPts = New List(Of Point3d)
            ChnBlg = New List(Of Double)
            EdgPts = New List(Of Point3d)

            ' Without braces every item is a straight vertex with zero bulge.
            If Not LnwLst.Contains("{") Then
              For ChnIdx = 0 To PrtChn.Count - 1
                Dim ChnNum As String
                ChnNum = PrtChn(ChnIdx)
                ChnNum = ChnNum.Replace("{", "").Replace("}", "")
                ChnPts.Add(PointList.LocationOf(PntLst, ChnNum))
                ChnBlg.Add(0)
              Next
            Else
              ' PrtPts holds the bare point numbers at the same indices as PrtChn, so arc ranges
              ' can be read by index.
              Dim PrtPts As New List(Of String)(PrtChn.Count)
              For Each ArcPnt As String In PrtChn
                PrtPts.Add(ArcPnt.Replace("{", "").Replace("}", ""))
              Next
              For PtlIdx = 0 To PrtChn.Count - 1
                Dim PntIdx As String = PrtChn(PtlIdx)
                ' An arc runs from a "{" item to the first later item ending with "}". If none
                ' follows, the opening item is skipped and later items are taken one by one as
                ' straight vertices.
                If PntIdx.StartsWith("{") Then
                  Dim ArcBeg As Integer = PtlIdx
                  Dim ArcEnd As Integer = 0
                  For EndIdx = PtlIdx + 1 To PrtChn.Count - 1
                    If PrtChn(EndIdx).EndsWith("}") Then ArcEnd = EndIdx : Exit For
                  Next
                  If ArcEnd > 0 Then
                    'Calculate the number of points.
                    Dim ArcPts As Integer = ArcEnd - ArcBeg + 1
                    ' A brace run of two points, such as "{5,6}", cannot define an arc; it is
                    ' reported on the command line and its points are not added as an arc.
                    If ArcPts > 2 Then
                      Dim ArcCrv As CircularArc3d = New CircularArc3d
                      ' For three points, the second is the point on the arc and the third is the
                      ' end: "{1,2,3}" draws an arc from 1 through 2 to 3.
                      If ArcPts = 3 Then
                        Dim ArcMgn, ArcEnp, ArcSrp As Point3d
                        ArcSrp = PointList.LocationOf(PntLst, PrtPts.Item(PtlIdx + 0))
                        ArcEnp = PointList.LocationOf(PntLst, PrtPts.Item(PtlIdx + 1))
                        ArcMgn = PointList.LocationOf(PntLst, PrtPts.Item(PtlIdx + 2))
                        ArcCrv = New CircularArc3d(ArcSrp, ArcEnp, ArcMgn)
                      Else
                        ' Longer runs are fitted by ExtCircularArc.SetWeighted, with every point
                        ' given a weight of 1.
                        Dim ArgPts As List(Of Point3d)
                        Dim ArgWgt As List(Of Double)
                        ArgPts = New List(Of Point3d)
                        ArgWgt = New List(Of Double)
                        For ArcIdx As Integer = 0 To ArcPts - 1
                          Dim ArgNme As String = PrtPts.Item(PtlIdx + ArcIdx)
                          ArgPts.Add(PointList.LocationOf(PntLst, ArgNme))
                          ArgWgt.Add(1)
                        Next
                        ExtCircularArc.SetWeighted(ArcCrv, ArgPts, ArgWgt)
                      End If
                      ' A bulge belongs to the vertex where the arc starts. When the chain already
                      ' ends at the arc's start, as with shared points in "{1,2,3},{3,4,5}", that
                      ' vertex's bulge is overwritten instead of adding a duplicate vertex.
                      If Not SupExtPoint3d.EndsWith(ChnPts, ArcCrv.StartPoint) Then
                        ChnPts.Add(ArcCrv.StartPoint)
                        ChnBlg.Add(ExtCircularArc.BulgeFactor(ArcCrv))
                      Else
                        ChnBlg(ChnBlg.Count - 1) = ExtCircularArc.BulgeFactor(ArcCrv)
                      End If
                      ' The arc's end vertex gets zero bulge, which a following arc may overwrite.
                      ChnPts.Add(ArcCrv.EndPoint)
                      ChnBlg.Add(0)
                      If Not SupExtPoint3d.EndsWith(EdgPts, ArcCrv.StartPoint) Then EdgPts.Add(ArcCrv.StartPoint)
                      ' EdgPts receives the arc's start, the points from ExtCircularArc.Points and
                      ' its end, so 3DPolyArc can draw the curve as straight segments.
                      EdgPts.AddRange(ExtCircularArc.Points(ArcCrv, MidVal))
                      EdgPts.Add(ArcCrv.EndPoint)
                      ArcCrv.Dispose()
                      ' The inner arc items are skipped. Example: an arc at index 2 with 3 points
                      ' sets PtlIdx to 4, and Next moves on to 5, just after the closing item.
                      PtlIdx += (ArcPts - 1)
                    Else
                      'Write a failed curve message to the command line.
                      SupExtEditor.EchoString(ActEdt, "Curve failure in the following line string:", True)
                      ' The whole stored value is echoed so the user can find the faulty string.
                      SupExtEditor.EchoString(ActEdt, LnwLst, True)
                    End If
                  End If
                Else
                  Dim BegPnt As Point3d = PointList.LocationOf(PntLst, PrtPts.Item(PtlIdx))
                  ChnPts.Add(BegPnt)
                  ChnBlg.Add(0)
                  If Not SupExtPoint3d.EndsWith(EdgPts, BegPnt) Then EdgPts.Add(BegPnt)
                End If
              Next
            End If

            'Apply flattened to the points
            If LtyFlt = "Y" Then SupExtPoint3d.SetElevation(ChnPts, 0) : SupExtPoint3d.SetElevation(EdgPts, 0)

            ' For building closes, PolyBldgClose supplies an extra vertex; it is added, and the
            ' string closed, only when SupExtPoint3d.IsValid accepts it.
            If PrtCod = "B" Then
              Dim BegPnt As Point3d = SupExtPolyline.PolyBldgClose(ChnPts)
              If SupExtPoint3d.IsValid(BegPnt) Then
                ChnPts.Add(BegPnt)
                ChnBlg.Add(0)
                EdgPts.Add(BegPnt)
                PrtClo = True
              End If
            End If

            ' At least two vertices are needed before any entity is built.
            If ChnPts.Count > 1 Then
              Select Case LyrTyp
                Case "2DPOLY", "FEATURE"
                  Dim AcPly As Polyline = New Polyline(ChnPts.Count)
                  Using AcPly
                    AcPly.SetDatabaseDefaults()
                    'Add vertices to the polyline.
                    For ChnIdx = 0 To ChnPts.Count - 1
                      ' Lightweight polylines keep only X and Y per vertex, along with the bulges;
                      ' the elevation comes from the first point alone.
                      AcPly.AddVertexAt(ChnIdx, SupExtPoint3d.To2D(ChnPts(ChnIdx)), ChnBlg(ChnIdx), 0, 0)
                    Next
                    AcPly.Elevation = ChnPts(0).Z
                    AcPly.Closed = PrtClo
                    AcPly.LayerId = LayerAdd(ActDbs, LyoPrt, -1)
                    AcPly.LinetypeId = LtypeAdd(ActDbs, LtpPrt)
                    AcPly.ColorIndex = SupExtColor.String2Index(LcsPrt)
                    ' Plinegen makes the linetype pattern run continuously across vertices instead
                    ' of restarting at each one.
                    AcPly.Plinegen = True
                    If LyrTyp = "2DPOLY" Then
                      AcBlk.AppendEntity(AcPly)
                      AcTrn.AddNewlyCreatedDBObject(AcPly, True)
                      EntLst.Add(AcPly.ObjectId)
                    End If
                  End Using
                ' Fit-curve 2D polylines pass through the points at the first point's elevation
                ' and ignore the bulges.
                Case "2DPOLYFIT"
                  Dim PlyTyp As Poly2dType = Poly2dType.FitCurvePoly
                  Dim PlyPts As Point3dCollection = SupExtPntCollection.ToCollection(ChnPts)
                  Dim AcPly2d As Polyline2d = New Polyline2d(PlyTyp, PlyPts, ChnPts(0).Z, PrtClo, 0, 0, Nothing)
                  Using AcPly2d
                    AcPly2d.SetDatabaseDefaults()
                    AcPly2d.LayerId = LayerAdd(ActDbs, LyoPrt, -1)
                    AcPly2d.LinetypeId = LtypeAdd(ActDbs, LtpPrt)
                    AcPly2d.ColorIndex = SupExtColor.String2Index(LcsPrt)
                    AcBlk.AppendEntity(AcPly2d)
                    AcTrn.AddNewlyCreatedDBObject(AcPly2d, True)
                    EntLst.Add(AcPly2d.ObjectId)
                  End Using
                ' 3DPOLY uses the vertices as they are; 3DPOLYARC uses the densified EdgPts when
                ' any exist; 3DPOLYSPL builds a cubic spline 3D polyline. None of these uses
                ' bulges.
                Case "3DPOLY", "3DPOLYARC", "3DPOLYSPL"
                  Dim PlyPts As Point3dCollection = New Point3dCollection
                  Dim PlyTyp As Poly3dType = Poly3dType.SimplePoly
                  Select Case LyrTyp
                    Case "3DPOLY"
                      PlyPts = SupExtPntCollection.ToCollection(ChnPts)
                    Case "3DPOLYARC"
                      If EdgPts.Count > 0 Then
                        PlyPts = SupExtPntCollection.ToCollection(EdgPts)
                      Else
                        PlyPts = SupExtPntCollection.ToCollection(ChnPts)
                      End If
                    Case "3DPOLYSPL"
                      PlyPts = SupExtPntCollection.ToCollection(ChnPts)
                      PlyTyp = Poly3dType.CubicSplinePoly
                  End Select
                  Dim AcPly3d As Polyline3d = New Polyline3d(PlyTyp, PlyPts, PrtClo)
                  Using AcPly3d
                    AcPly3d.SetDatabaseDefaults()
                    AcPly3d.LayerId = LayerAdd(ActDbs, LyoPrt, -1)
                    AcPly3d.LinetypeId = LtypeAdd(ActDbs, LtpPrt)
                    AcPly3d.ColorIndex = SupExtColor.String2Index(LcsPrt)
                    AcBlk.AppendEntity(AcPly3d)
                    AcTrn.AddNewlyCreatedDBObject(AcPly3d, True)
                    EntLst.Add(AcPly3d.ObjectId)
                  End Using
                Case "SPLINE"
                  ' The spline is built from the points with order 4 and a fit tolerance of 0.
                  Dim PlySpl As Spline = New Spline(SupExtPntCollection.ToCollection(ChnPts), 4, 0)
                  Using PlySpl
                    PlySpl.SetDatabaseDefaults()
                    PlySpl.LayerId = LayerAdd(ActDbs, LyoPrt, -1)
                    PlySpl.LinetypeId = LtypeAdd(ActDbs, LtpPrt)
                    PlySpl.ColorIndex = SupExtColor.String2Index(LcsPrt)
                    AcBlk.AppendEntity(PlySpl)
                    AcTrn.AddNewlyCreatedDBObject(PlySpl, True)
                    EntLst.Add(PlySpl.ObjectId)
                  End Using
              End Select
            End If
          End If
        Next

        ' PrtNam lists block names already defined. Names are appended as blocks are loaded, so
        ' each symbol file is loaded at most once per run.
        Dim PrtNam As List(Of String) = BlockList(ActDbs, False, False)
        For PrtIdx As Integer = 0 To PntLst.Count - 1
          Dim PntOpt As SurveyPoint = PntLst(PrtIdx)
          ' The symbol pass tests every point against every enabled row, including the grid's last
          ' row. One point can receive several symbols when several row codes are among its
          ' tokens.
          Dim PtxPrt As List(Of String) = New List(Of String)(PntOpt.RawDescription.ToUpper.Split(" "))
          For CtlIdx As Integer = 0 To WrkGrd.Rows.Count - 1
            If WrkGrd("ColTog", CtlIdx).Value = True Then
              Dim PrtStr As String = UCase(WrkGrd("ColCod", CtlIdx).Value)
              If PtxPrt.Contains(PrtStr.ToUpper) Then
                ' A symbol value containing "\" is a drawing path that must exist. Any other value
                ' is a block name, and FindDrawing is asked for a drawing file to load it from.
                Dim SymPth As String = WrkGrd("ColSym", CtlIdx).Value.ToString.Replace("/", "\")
                If GenStrings.IsValid(SymPth) Then
                  Dim LtyFlt, LyoPrt, LcsPrt, SclPrt As String
                  LtyFlt = IIf(FltAll.Checked, "Y", IIf((WrkGrd("ColFlt", CtlIdx).Value) = True, "Y", "N"))
                  LyoPrt = WrkGrd("ColLay", CtlIdx).Value
                  LcsPrt = WrkGrd("ColCol", CtlIdx).Value
                  SclPrt = WrkGrd("ColScl", CtlIdx).Value
                  ' An empty Scale cell falls back to the drawing's LTSCALE system variable.
                  Dim PrtSca As Double = IIf(GenStrings.IsValid(SclPrt), GenStrings.ToDouble(SclPrt), Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("LTSCALE"))
                  Dim PrtFlt As Boolean = LtyFlt = "Y"
                  Dim SymLoc As Point3d = IIf(PrtFlt, New Point3d(PntOpt.Easting, PntOpt.Northing, 0), PntOpt.Location)
                  Dim SymNam, SymFlt As String
                  SymNam = "" : SymFlt = ""
                  If SymPth.Contains("\") Then
                    If File.Exists(SymPth) Then
                      SymFlt = SymPth
                      SymNam = Path.GetFileNameWithoutExtension(SymPth)
                    End If
                  Else
                    SymNam = SymPth
                    SymFlt = SupExtEditor.FindDrawing(ActEdt, SymNam, "")
                  End If
                  If GenStrings.IsValid(SymNam) Then
                    Dim SymLod As Boolean = PrtNam.Contains(SymNam)
                    ' Both statements after Then depend on the condition, so a name is added to
                    ' PrtNam even when BlockLoad fails, and the load is not tried again this run.
                    If Not SymLod AndAlso GenStrings.IsValid(SymFlt) Then SymLod = BlockLoad(ActDbs, SymFlt, SymNam) : PrtNam.Add(SymNam)
                    If SymLod Then
                      Using AcTbl As BlockTable = ActDbs.BlockTableId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                        Using AcRef As BlockReference = New BlockReference(SymLoc, AcTbl.Item(SymNam))
                          AcRef.SetDatabaseDefaults()
                          AcRef.ScaleFactors = New Scale3d(PrtSca, PrtSca, PrtSca)
                          AcRef.LayerId = LayerAdd(ActDbs, LyoPrt, -1)
                          AcRef.ColorIndex = SupExtColor.String2Index(LcsPrt)
                          ' "!RAvalue" in the description rotates the block by that bearing value,
                          ' read up to the next space. PntPolar places a point one unit away along
                          ' it, and AngleMath turns that into the rotation.
                          If PntOpt.RawDescription.Contains("!RA") Then
                            Dim BrgAng As String = GenStrings.Extract(PntOpt.RawDescription, "!RA", " ")
                            Dim BrgPnt As Point3d = SupExtMath.PntPolar(AcRef.Position, GenStrings.ToDouble(BrgAng), 1, Double.MinValue)
                            AcRef.Rotation = SupExtMath.AngleMath(AcRef.Position, BrgPnt)
                          ElseIf PntOpt.RawDescription.Contains("!RP") Then
                            Dim BrgPnt As String = GenStrings.Extract(PntOpt.RawDescription, "!RP", " ")
                            Dim BrgLoc As Point3d = PointList.LocationOf(PntLst, BrgPnt)
                            If SupExtPoint3d.IsValid(BrgLoc) Then AcRef.Rotation = SupExtMath.AngleMath(AcRef.Position, BrgLoc)
                          End If
                          AcBlk.AppendEntity(AcRef)
                          AcTrn.AddNewlyCreatedDBObject(AcRef, True)
                          EntLst.Add(AcRef.ObjectId)
                        End Using
                      End Using
                    End If
                  End If
                End If
              End If
            End If
          Next
        Next
        ' The application name is registered before XData uses it. The XData holds the name and a
        ' "2.0" string, and is written only to entities recorded in EntLst.
        RegAppAdd(ActDbs, AppNam)
        Using AcRes As New ResultBuffer
          AcRes.Add(New TypedValue(1001, AppNam))
          AcRes.Add(New TypedValue(1000, "2.0"))
          For Each ChnId As ObjectId In EntLst
            Using ChnEnt As Entity = ChnId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
              ChnEnt.XData = AcRes
            End Using
          Next
        End Using
        ' A temporary point group made through GrpTmp is removed once it has been used.
        If GrpLst.Items.Contains("TempPointGroup") Then Points.GroupDelete("TempPointGroup")
        ' DialogResult is set to OK before the commit so the caller can tell the run finished.
        Accept.DialogResult = Windows.Forms.DialogResult.OK
        Me.Cursor = Cursors.Default

        GenSystem.DoEvents()
        AcTrn.Commit()
        Me.Close()
      Else
        MsgBox("No Points Defined", vbExclamation, Me.Text)
      End If
    End Using
  End Sub

  ''' <summary>
  ''' Cancel only closes the form; FormClosing still saves the options.
  ''' </summary>
  Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' The form is hidden while GroupMakeTemp runs so the user can work in the drawing. On success
  ''' the temporary group is added to the combo box and selected.
  ''' </summary>
  Private Sub GrpTmp_Click(sender As System.Object, e As System.EventArgs) Handles GrpTmp.Click
    SupExtEditor.FormHide(ActEdt, Me, False)
    Using AcTrn As Transaction = ActDbs.TransactionManager.StartTransaction
      If Points.GroupMakeTemp Then
        GenForms.CheckAdd(GrpLst, "TempPointGroup") : GrpLst.Text = "TempPointGroup"
      End If
      AcTrn.Commit()
    End Using
    SupExtEditor.FormShow(ActEdt, Me, False)
  End Sub

  ''' <summary>
  ''' Options are saved on every close, including Cancel, and restored by MainForm_Load.
  ''' </summary>
  Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    GenRegistry.RegPutValue("MapWorks", ObjKey, "AdcFil", AdcFil.Text)
    GenRegistry.RegPutValue("MapWorks", ObjKey, "DelOld", DelOld.Checked)
    GenRegistry.RegPutValue("MapWorks", ObjKey, "FltAll", FltAll.Checked)
    GenRegistry.RegPutValue("MapWorks", ObjKey, "OptGrp", OptGrp.Checked)
    GenRegistry.RegPutValue("MapWorks", ObjKey, "OptFil", OptFil.Checked)
    GenRegistry.RegPutValue("MapWorks", ObjKey, "MidOrd", MidOrd.Text)
    GenRegistry.RegPutValue("MapWorks", ObjKey, "PrcMth", PrcMth.Text)
    GenRegistry.RegPutValue("MapWorks", ObjKey, "SplSeg", SplSeg.Text)
    GenRegistry.RegPutValue("MapWorks", ObjKey, "SplWgt", SplWgt.Text)
  End Sub

  Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
    If SupExtEditor.DarkTheme(ActEdt) Then GenForms.SetDark(Me, AppUseBlu)
    ' The title gets a prefix except when a debugger is attached.
    If Not System.Diagnostics.Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text
    AdcFil.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "AdcFil", "")
    DelOld.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "DelOld", True)
    FltAll.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "FltAll", False)
    MidOrd.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "MidOrd", "0.25")
    OptGrp.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "OptGrp", True)
    OptFil.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "OptFil", False)
    PrcMth.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "PrcMth", "Generic Connect")
    SplSeg.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "SplSeg", "8")
    SplWgt.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "SplWgt", "0.6")
    ' Called directly so the enabled state of the group and file controls matches the restored
    ' option buttons.
    OptPts_CheckedChanged(Nothing, Nothing)

    Using AcTrn As Transaction = ActDbs.TransactionManager.StartTransaction
      Dim GrpNam As List(Of String) = Points.GroupNames
      ' Accept is enabled here only when the drawing has point groups; the first group is
      ' preselected.
      If GrpNam.Count > 0 Then GrpLst.Items.AddRange(GrpNam.ToArray) : GrpLst.SelectedIndex = 0 : Accept.Enabled = True
    End Using

    Dim CtlLnw As DataGridViewComboBoxColumn
    CtlLnw = DirectCast(WrkGrd.Columns("ColDrw"), DataGridViewComboBoxColumn)
    ' Connect choices; Accept_Click compares their uppercased forms (2DPOLY, 3DPOLYARC and so on),
    ' and "(None)" matches no case, so nothing is drawn for it.
    CtlLnw.Items.AddRange(New String() {"(None)", "2DPoly", "2DPolyFit", "3DPoly", "3DPolyArc", "3DPolySpl", "Spline"})

    Dim CtlCls As DataGridViewComboBoxColumn
    CtlCls = DirectCast(WrkGrd.Columns("ColCls"), DataGridViewComboBoxColumn)
    ' Close choices; only the first letter (O, C, B or "(") reaches the parser.
    CtlCls.Items.AddRange(New String() {"(None)", "Open", "Close", "BClose"})

    ' Reloads the control file last used, whose path was restored into AdcFil above.
    LoadControl()

    Cancel.Focus()
  End Sub

  Private Sub MainForm_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
    WrkGrd.AutoResizeColumns()
  End Sub

  Private Sub OptPts_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles OptGrp.CheckedChanged, OptFil.CheckedChanged
    GrpLst.Enabled = OptGrp.Checked : GrpTmp.Enabled = OptGrp.Checked
    SvyFil.Enabled = OptFil.Checked : SvySel.Enabled = OptFil.Checked
  End Sub

  ''' <summary>
  ''' Commits check box and combo box edits at once, so a cell's Value reflects the click before the
  ''' cell loses focus.
  ''' </summary>
  Private Sub WrkGrd_CurrentCellDirtyStateChanged(sender As System.Object, e As System.EventArgs) Handles WrkGrd.CurrentCellDirtyStateChanged
    If WrkGrd.IsCurrentCellDirty Then WrkGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
  End Sub

  ''' <summary>
  ''' Suppressed so combo cells holding values outside their item lists, for example from an older
  ''' control file, do not raise error dialogs.
  ''' </summary>
  Private Sub WrkGrd_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles WrkGrd.DataError
    'Do Nothing.... Supress the error...
  End Sub

  ''' <summary>
  ''' Defaults for every new row: enabled, Connect "2DPoly", Close "Open". This also fires for rows
  ''' added by LoadControl and the SDMS branch, before their own values are set.
  ''' </summary>
  Private Sub WrkGrd_RowsAdded(sender As Object, e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles WrkGrd.RowsAdded
    WrkGrd.Item(0, e.RowIndex).Value = True
    WrkGrd.Item(4, e.RowIndex).Value = "2DPoly"
    WrkGrd.Item(5, e.RowIndex).Value = "Open"
  End Sub

  Private Sub ShoHlp_Click(sender As Object, e As System.EventArgs) Handles ShoHlp.Click
    SupExtEditor.ShowHelp(ActEdt, ObjKey)
  End Sub

  Private Sub SvySel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SvySel.Click
    Dim FilDlg As OpenFileDialog = New OpenFileDialog()
    ' The file filter comes from the point import formats that PointSupport.PntFileRead reads in
    ' file mode.
    FilDlg.Filter = GenSystem.ExtFilters(PointSupport.PntImportFilters)
    FilDlg.Title = "Select Coordinate File"
    If FilDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
      Me.SvyFil.Text = FilDlg.FileName
    End If
    WrkGrd.Focus()
  End Sub

  Private Sub TbrAll_Click(sender As System.Object, e As System.EventArgs) Handles TbrAll.Click
    For RowNdx As Integer = 0 To WrkGrd.Rows.Count - 1
      WrkGrd(0, RowNdx).Value = True
    Next
  End Sub

  Private Sub TbrAdd_Click(sender As Object, e As System.EventArgs) Handles TbrAdd.Click
    WrkGrd.Rows.Add()
    WrkGrd.FirstDisplayedScrollingRowIndex = WrkGrd.Rows.Count - 1
  End Sub

  Private Sub TbrCpy_Click(sender As Object, e As System.EventArgs) Handles TbrCpy.Click
    GenDataGrid.Copy(WrkGrd)
  End Sub

  Private Sub TbrCut_Click(sender As Object, e As System.EventArgs) Handles TbrCut.Click
    GenDataGrid.Cut(WrkGrd)
  End Sub

  Private Sub TbrDel_Click(sender As Object, e As System.EventArgs) Handles TbrDel.Click
    GenDataGrid.RowDelete(WrkGrd)
  End Sub

  Private Sub TbrExl_Click(sender As Object, e As System.EventArgs) Handles TbrExl.Click
    GenDataGrid.SendToExcel(WrkGrd, False)
  End Sub

  Private Sub TbrIns_Click(sender As Object, e As System.EventArgs) Handles TbrIns.Click
    GenDataGrid.RowInsert(WrkGrd)
  End Sub

  Private Sub TbrMdn_Click(sender As Object, e As System.EventArgs) Handles TbrMdn.Click
    GenDataGrid.MoveRowsDown(WrkGrd)
  End Sub

  Private Sub TbrMup_Click(sender As Object, e As System.EventArgs) Handles TbrMup.Click
    GenDataGrid.MoveRowsUp(WrkGrd)
  End Sub

  Private Sub TbrNew_Click(sender As Object, e As System.EventArgs) Handles TbrNew.Click
    WrkGrd.Rows.Clear()
  End Sub

  Private Sub TbrNon_Click(sender As System.Object, e As System.EventArgs) Handles TbrNon.Click
    For RowNdx As Integer = 0 To WrkGrd.Rows.Count - 1
      WrkGrd(0, RowNdx).Value = False
    Next
  End Sub

  ''' <summary>
  ''' Choosing a control file replaces the whole grid with that file's rows.
  ''' </summary>
  Private Sub TbrOpn_Click(sender As Object, e As System.EventArgs) Handles TbrOpn.Click
    Dim FilDlg As OpenFileDialog = New OpenFileDialog()
    FilDlg.Filter = "Auto Draw Control File (*.adc)|*.adc"
    FilDlg.Title = "Select Data File"
    If FilDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
      WrkGrd.Rows.Clear()
      Me.AdcFil.Text = FilDlg.FileName
      LoadControl()
    End If
    WrkGrd.Focus()
  End Sub

  Private Sub TbrPrt_Click(sender As Object, e As System.EventArgs) Handles TbrPrt.Click
    SupExtDataGrid.SendToBrowser(WrkGrd)
  End Sub

  Private Sub TbrPst_Click(sender As Object, e As System.EventArgs) Handles TbrPst.Click
    GenDataGrid.Paste(WrkGrd)
  End Sub

  ''' <summary>
  ''' Writes the format that LoadControl reads: an identity line, the row count, a header line, then
  ''' one ¦-joined line per row. Columns 0 and 6 are written as Y or N.
  ''' </summary>
  Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
    Dim FilDlg As SaveFileDialog = New SaveFileDialog()
    FilDlg.Filter = "Auto Draw Control File (*.adc)|*.adc"
    FilDlg.Title = "Create Data File"
    ' No overwrite prompt; opening for Output replaces any existing file.
    FilDlg.OverwritePrompt = False
    If FilDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
      Me.AdcFil.Text = FilDlg.FileName
      FileOpen(1, AdcFil.Text, Microsoft.VisualBasic.OpenMode.Output)
      PrintLine(1, "AlreMex ADC 1.0")
      ' The count is Rows.Count - 1, matching the rows written, which stop at RowCount - 2.
      PrintLine(1, Format(WrkGrd.Rows.Count - 1, ""))
      PrintLine(1, "*¦Code¦Symbol¦Scale¦Connect¦Close¦-¦Layer¦Color¦Linetype¦Description")
      For RowNdx As Integer = 0 To WrkGrd.RowCount - 2
        For ColNdx As Integer = 0 To WrkGrd.ColumnCount - 1
          If ColNdx = 0 Or ColNdx = 6 Then
            Print(1, IIf(WrkGrd(ColNdx, RowNdx).Value = True, "Y", "N"))
          Else
            Print(1, Trim(WrkGrd(ColNdx, RowNdx).Value))
          End If

          If ColNdx < WrkGrd.Columns.Count - 1 Then Print(1, "¦")
        Next
        Print(1, vbNewLine)
      Next
      FileClose(1)
    End If
    WrkGrd.Focus()
  End Sub

  Private Sub TbrSrt_Click(sender As Object, e As System.EventArgs) Handles TbrSrt.Click
    GenDataGrid.Sort(WrkGrd, 1, "A")
  End Sub

  Private Sub TbrTbl_Click(sender As Object, e As System.EventArgs) Handles TbrTbl.Click
    SupExtDataGrid.SendToTable(WrkGrd)
  End Sub

  Private Sub TbrWrd_Click(sender As Object, e As System.EventArgs) Handles TbrWrd.Click
    GenDataGrid.SendToWord(WrkGrd, False)
  End Sub

  ''' <summary>
  ''' Comparer for point numbers: two numbers compare by value, a number sorts before text, and two
  ''' texts compare as strings. Examples: "10" vs "9" gives 1; "5" vs "A" gives -1.
  ''' </summary>
  Private Function CompNumb(ByVal PntOne As String, ByVal PntTwo As String) As Integer
    If IsNumeric(PntOne) And IsNumeric(PntTwo) Then
      If GenStrings.ToInteger(PntOne) > GenStrings.ToInteger(PntTwo) Then
        Return 1
      ElseIf GenStrings.ToInteger(PntOne) < GenStrings.ToInteger(PntTwo) Then
        Return -1
      Else
        Return 0
      End If
    ElseIf IsNumeric(PntOne) And Not IsNumeric(PntTwo) Then
      Return -1
    ElseIf Not IsNumeric(PntOne) And IsNumeric(PntTwo) Then
      Return 1
    Else
      If PntOne > PntTwo Then
        Return 1
      ElseIf PntOne < PntTwo Then
        Return -1
      Else
        Return 0
      End If
    End If
  End Function

  ''' <summary>
  ''' Puts a prefix before the last point item of a "row¦closure¦points" value that equals the given
  ''' point number exactly.
  ''' </summary>
  Private Function PrefixLastItem(ByVal ChnVal As String, ByVal ItmVal As String, ByVal PfxVal As String) As String
    ' BarPos is 0 when the value has no "¦", so the whole string is treated as the point list.
    Dim BarPos As Integer = ChnVal.LastIndexOf("¦") + 1
    Dim ItmLst As New List(Of String)(ChnVal.Substring(BarPos).Split(","))
    Dim ItmIdx As Integer = ItmLst.LastIndexOf(ItmVal)
    ' Example: "3¦O¦10,11,12" with item "11" and prefix "{" returns "3¦O¦10,{11,12". An item not
    ' found returns the value unchanged.
    If ItmIdx < 0 Then Return ChnVal
    ItmLst(ItmIdx) = PfxVal & ItmVal
    Return ChnVal.Substring(0, BarPos) & String.Join(",", ItmLst.ToArray)
  End Function

  ''' <summary>
  ''' Fills the grid from the control file named in AdcFil. A missing file, or a first line other
  ''' than the identity string, leaves the grid as it was.
  ''' </summary>
  Private Sub LoadControl()
    WrkGrd.SuspendLayout()
    If File.Exists(AdcFil.Text) Then
      Using TxtStr As StreamReader = New StreamReader(AdcFil.Text, Encoding.Default)
        Dim FilStr As String
        FilStr = TxtStr.ReadLine()
        If FilStr = "AlreMex ADC 1.0" Then
          WrkGrd.Rows.Clear()
          Dim FilCnt As Integer
          FilCnt = GenStrings.ToInteger(TxtStr.ReadLine)

          ' Auto-sizing is turned off while rows are filled, then restored with all columns sized
          ' to content except the last, which fills the remaining width.
          For ColNdx As Integer = 0 To WrkGrd.Columns.Count - 1
            WrkGrd.Columns.Item(ColNdx).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
          Next

          ' The rows are added first and then filled in place; the RowsAdded defaults stay in any
          ' field a short line does not supply.
          If FilCnt > 0 Then WrkGrd.Rows.Add(FilCnt)
          ' The third line is the column header and is read only to skip it.
          FilStr = TxtStr.ReadLine()

          For RowNdx As Integer = 0 To FilCnt - 1
            FilStr = TxtStr.ReadLine.Trim
            ' Older connect names are mapped to "2DPoly". The replacement runs on the whole line,
            ' so any field holding these words changes too.
            FilStr = FilStr.Replace("2Dpoly", "2DPoly")
            FilStr = FilStr.Replace("Feature", "2DPoly")
            Dim CtlVal As List(Of String) = New List(Of String)(FilStr.Split("¦"))
            For ColNdx As Integer = 0 To CtlVal.Count - 1
              ' Columns 0 (Toggle) and 6 (Flatten) are stored as Y or N; every other field is
              ' trimmed text.
              If ColNdx = 0 Or ColNdx = 6 Then
                WrkGrd(ColNdx, RowNdx).Value = IIf(CtlVal(ColNdx) = "Y", True, False)
              Else
                WrkGrd(ColNdx, RowNdx).Value = Trim(CtlVal(ColNdx))
              End If
            Next
          Next

          For ColNdx As Integer = 0 To WrkGrd.Columns.Count - 2
            WrkGrd.Columns.Item(ColNdx).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
          Next

          WrkGrd.Columns.Item(WrkGrd.Columns.Count - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End If
        TxtStr.Close()
      End Using
    End If
    WrkGrd.ResumeLayout()
  End Sub

  Public Sub New()
    ' This call is required by the designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.

  End Sub

End Class
