' Provides three interactive point commands for the active drawing. HyperLink runs a settings loop
' whose values persist under the "MapWorks" registry key, then attaches an image-file hyperlink to
' each selected survey point whose text matches a regex. Interp builds new survey points along the
' line between two picked points, one at each elevation step. Inverse reads a method keyword and
' either lists properties of a three-point arc or passes picked point pairs to InversePoint and
' InverseMiddle. Each command does its database work inside one transaction on the active database
' and commits it at the end, including when the user cancels part way.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports System.Text.RegularExpressions


Partial Public Module PntCmdUtils

#Region "Hyperlink Routine"

  ''' <summary>
  ''' Each pass of the settings loop echoes the current values and asks for a keyword. A keyword
  ''' only changes the local copy of a setting. Enter saves all five settings to the registry and
  ''' runs the linking. Any other prompt status ends the command without saving anything or touching
  ''' a point.
  ''' </summary>
  Public Sub HyperLink()

    '--------------------------------------------------------------
    'Add hyperlinks to selected points that match a regular
    'expression.  Pertains to any type of survey point that is
    'defined.
    '--------------------------------------------------------------

    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

    ' This one registry section name is used for every read and write below, so settings carry
    ' over from one run to the next.
    Dim sRegNam As String = "PntHypDes"

    Dim sDwgPth As String = SupExtEditor.FullName(SupExtEditor.ActEdt())
    ' Holds the folder of the current drawing, derived from the same full name as sDwgPth. It is
    ' used only as the fallback image folder when none has been stored.
    Dim sDwgFol As String = System.IO.Path.GetDirectoryName(SupExtEditor.FullName(SupExtEditor.ActEdt()))

    Dim sImgFol As String = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", sRegNam, "ImgFol", sDwgFol))
    Dim sImgExt As String = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", sRegNam, "ImgExt", "Jpg"))

    ' The default pattern takes the trailing run of characters that are not hyphens. For
    ' "TREE-1042" the match is "1042", so the file looked for is 1042.jpg in the image folder.
    ' Text with no hyphen matches as a whole.
    Dim sRegStr As String = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", sRegNam, "RegStr", "[^-]+$"))
    Dim sRelPth As String = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", sRegNam, "RelPth", "Yes"))
    ' Only the exact value "Desc" uses the full description; any other value uses the point number
    ' (the Point property) as the text to match.
    Dim sUseTyp As String = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", sRegNam, "UseTyp", "Desc"))

    Dim oPtkOpt As New PromptKeywordOptions(vbCrLf + "DS> Option or <Enter to start>")

    oPtkOpt.Keywords.Add("Extension")
    oPtkOpt.Keywords.Add("Folder")
    oPtkOpt.Keywords.Add("Mask")
    oPtkOpt.Keywords.Add("Relative")
    oPtkOpt.Keywords.Add("Type")

    ' With AllowNone, pressing Enter returns PromptStatus.None, and the loop treats that as the
    ' signal to store the settings and start.
    oPtkOpt.AllowNone = True

    '--Flag to add hyperlinks
    Dim bAddHyp As Boolean = False

    Do Until bAddHyp = True

      SupExtEditor.EchoString(SupExtEditor.ActEdt(), _
                              String.Format("DS> Regex: {0}, Relative: {1}, Extension: {2}, Type: {3}", _
                                            sRegStr, sRelPth, sImgExt, sUseTyp), True)

      SupExtEditor.EchoString(SupExtEditor.ActEdt(), String.Format("DS> Folder: {0}", sImgFol), True)

      Dim oPtrRes As PromptResult = SupExtEditor.ActEdt().GetKeywords(oPtkOpt)

      If oPtrRes.Status = PromptStatus.OK Then

        '--Process keyword
        Select Case oPtrRes.StringResult.ToUpper

          Case "EXTENSION"

            Dim oPtkOpt2 As New PromptKeywordOptions(vbCrLf + "DS> File Extension:")
            oPtkOpt2.Keywords.Add("Bmp")
            oPtkOpt2.Keywords.Add("Gif")
            oPtkOpt2.Keywords.Add("Jpg")
            oPtkOpt2.Keywords.Add("Png")
            oPtkOpt2.Keywords.Add("Tif")
            ' The default comes from the registry, and sImgExt is used only when nothing is
            ' stored. A change made earlier in this run but not yet saved therefore does not
            ' become the default while a stored value exists.
            oPtkOpt2.Keywords.Default = CStr(DotNetSupp.GenRegistry.RegGetValue( _
                                            "MapWorks", sRegNam, "ImgExt", sImgExt))

            Dim oPtrRes2 As PromptResult = SupExtEditor.ActEdt().GetKeywords(oPtkOpt2)

            ' On cancel the status is neither OK nor Keyword, so the previous extension is kept.
            If oPtrRes2.Status = PromptStatus.OK Or oPtrRes2.Status = PromptStatus.Keyword Then
              sImgExt = oPtrRes2.StringResult
            End If

          Case "FOLDER"

            Using oFolDlg As New System.Windows.Forms.FolderBrowserDialog

              oFolDlg.Description = "Select Image Folder"
              oFolDlg.ShowNewFolderButton = False
              ' The dialog opens at the current folder, and cancelling it leaves sImgFol as it
              ' was.
              oFolDlg.SelectedPath = sImgFol

              Dim oDlgRes As System.Windows.Forms.DialogResult = oFolDlg.ShowDialog

              If oDlgRes = System.Windows.Forms.DialogResult.OK Then
                sImgFol = oFolDlg.SelectedPath
              End If

            End Using

          Case "MASK"

            Dim oPtsOpt As New PromptStringOptions(vbCrLf + "DS> Regex String:")
            ' The pattern is taken as typed and passed unchanged to Regex.Match during linking.
            oPtsOpt.DefaultValue = sRegStr

            Dim oPtsRes As PromptResult = SupExtEditor.ActEdt().GetString(oPtsOpt)

            If oPtsRes.Status = PromptStatus.OK Then
              sRegStr = oPtsRes.StringResult
            End If

          Case "RELATIVE"

            Dim oPtkOpt2 As New PromptKeywordOptions(vbCrLf + "DS> Relative Path:")
            oPtkOpt2.Keywords.Add("Yes")
            oPtkOpt2.Keywords.Add("No")
            oPtkOpt2.Keywords.Default = CStr(DotNetSupp.GenRegistry.RegGetValue( _
                                            "MapWorks", sRegNam, "RelPth", sRelPth))

            Dim oPtrRes2 As PromptResult = SupExtEditor.ActEdt().GetKeywords(oPtkOpt2)

            If oPtrRes2.Status = PromptStatus.OK Or oPtrRes2.Status = PromptStatus.Keyword Then
              sRelPth = oPtrRes2.StringResult
            End If

          Case "TYPE"

            ' Choosing Type gives no prompt; each choice flips the setting between "Desc" and
            ' "Name".
            sUseTyp = CStr(IIf(sUseTyp = "Desc", "Name", "Desc"))

        End Select

      ElseIf oPtrRes.Status = PromptStatus.None Then

        '--Store image params
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", sRegNam, "ImgFol", sImgFol)
        ' The settings are stored before any selection, so they persist even when no point is
        ' picked.
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", sRegNam, "ImgExt", sImgExt)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", sRegNam, "RegStr", sRegStr)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", sRegNam, "RelPth", sRelPth)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", sRegNam, "UseTyp", sUseTyp)

        Using oTrsPts As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction

          ' When nothing is selected the loop is skipped, but the transaction is still committed.
          Dim oSurPnts As List(Of SurveyPoint) = Points.SelectPoints("")

          If oSurPnts.Count > 0 Then

            For Each oSurPnt As SurveyPoint In oSurPnts

              Dim sPntTyp As String = CStr(IIf(sUseTyp = "Desc", _
                                             oSurPnt.FullDescription, oSurPnt.Point))

              ' Only the first match is used, and its text becomes the image file's base name.
              Dim sPntRgx As String = Regex.Match(sPntTyp, sRegStr).ToString

              If DotNetSupp.GenStrings.IsValid(sPntRgx) = True Then

                ' The path is built as folder + "\" + match + "." + lowercase extension. With the
                ' match 1042 and the extension Jpg this gives <folder>\1042.jpg.
                Dim sFilImg As String = sImgFol + "\" + sPntRgx + "." + sImgExt.ToLower

                ' Existence is checked on the absolute path, before any conversion to a relative
                ' link.
                If IO.File.Exists(sFilImg) = True Then

                  '--Copy value
                  Dim sPntLnk As String = sFilImg

                  ' The point is opened for write inside the transaction so that its hyperlink
                  ' collection can be changed.
                  Dim oEntPnt As Entity = CType(oSurPnt.ObjectId.GetObject(OpenMode.ForWrite), Entity)

                  ' The comparison ignores case, so "yes" also makes the link relative to the
                  ' drawing's full path.
                  If sRelPth.ToUpper = "YES" Then
                    sPntLnk = DotNetSupp.GenSystem.GetRelativePath(sDwgPth, sPntLnk)
                  End If

                  Using oHypLnks As HyperLinkCollection = oEntPnt.Hyperlinks()

                    '--Check to see if already exists first
                    Dim oLnkSrc As HyperLink = Nothing

                    ' An existing link with the same name, compared without case, is removed
                    ' before the new one is added, so running the command again does not stack
                    ' duplicate links on a point.
                    If oHypLnks.Count > 0 Then

                      For Each oLnkDes As HyperLink In oHypLnks
                        If oLnkDes.Name.ToUpper = sPntLnk.ToUpper Then
                          oLnkSrc = oLnkDes
                          ' The loop exits as soon as a match is found, and removal happens only
                          ' after the enumeration has finished.
                          Exit For
                        End If
                      Next oLnkDes

                    End If

                    If oLnkSrc IsNot Nothing Then oHypLnks.Remove(oLnkSrc)

                    Using oHypLnk As New HyperLink

                      oHypLnk.Name = sPntLnk
                      ' The description is the file name without its extension, which equals the
                      ' matched text.
                      oHypLnk.Description = IO.Path.GetFileNameWithoutExtension(sPntLnk)

                      oHypLnks.Add(oHypLnk)

                    End Using

                  End Using

                Else
                  ' A missing image is reported and that point is skipped; the other points are
                  ' still processed.
                  SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Image [" + sFilImg + "] Not Found", True)
                End If

              End If

            Next oSurPnt

          End If

          oTrsPts.Commit()

        End Using

        ' Ends the loop after the linking pass.
        bAddHyp = True

      Else

        ' A cancel or error at the option prompt ends the loop without saving settings or adding
        ' links.
        bAddHyp = True

      End If

    Loop

  End Sub

#End Region

#Region "Interp Routine"

  ''' <summary>
  ''' Picks a begin and an end point, then reads a start elevation and a step. It creates one point
  ''' for each step from the start elevation up to the truncated end elevation. Each point is placed
  ''' along the line from the begin point at a horizontal offset proportional to how far its
  ''' elevation is from the begin point's elevation.
  ''' </summary>
  Public Sub Interp()

    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

    Using oTransact As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction

      Dim oPikPt1 As Points.PickPoint = Points.SelectPoint("DS> Begin Point:", Nothing)

      If oPikPt1.ValPik = True Then

        ' The first pick's location is passed to the second pick as its reference point.
        Dim oPikPt2 As Points.PickPoint = Points.SelectPoint("DS> Ending Point:", oPikPt1.PntLoc)

        If oPikPt2.ValPik = True Then

          Dim oPrdOpt1 As New PromptDoubleOptions(vbCrLf + "DS> Begin Elev:")
          ' Fix truncates toward zero, so a begin Z of 100.37 gives a default of 101, the first
          ' whole elevation above the start.
          oPrdOpt1.DefaultValue = Fix(oPikPt1.PntLoc.Z) + 1.0#

          Dim oPrdRes1 As PromptDoubleResult = SupExtEditor.ActEdt().GetDouble(oPrdOpt1)

          If oPrdRes1.Status = PromptStatus.OK Then

            Dim oPrdOpt2 As New PromptDoubleOptions(vbCrLf + "DS> Increment:")
            ' The increment default is shared with other commands through the "AppGenSet" section.
            oPrdOpt2.DefaultValue = CDbl(DotNetSupp.GenRegistry.RegGetValue( _
                "MapWorks", "AppGenSet", "ElvInc", 1.0))

            Dim oPrdRes2 As PromptDoubleResult = SupExtEditor.ActEdt().GetDouble(oPrdOpt2)

            If oPrdRes2.Status = PromptStatus.OK Then
              ' A zero or negative increment creates nothing and is not stored.
              If oPrdRes2.Value > 0 Then

                Dim oSurPnts As New List(Of SurveyPoint)

                '--Store increment
                DotNetSupp.GenRegistry.RegPutValue("MapWorks", "AppGenSet", "ElvInc", oPrdRes2.Value)

                Dim dAzmTmp As Double = SupExtMath.Azimuth(oPikPt1.PntLoc, oPikPt2.PntLoc)

                Dim dHztDis As Double = SupExtMath.Distance(oPikPt1.PntLoc, oPikPt2.PntLoc, False)
                Dim dVerDis As Double = oPikPt2.PntLoc.Z - oPikPt1.PntLoc.Z
                ' Works out the horizontal run per unit of rise, dHztDis / dVerDis. For a 50-unit
                ' run and a 2-unit rise this is 25 units per unit of elevation.
                Dim dVerPct As Double = 1.0 / (dVerDis / dHztDis)

                Dim dSrtElv As Double = oPrdRes1.Value
                ' The end elevation is truncated, so an end Z of 104.8 gives 104.
                Dim dEndElv As Double = Fix(oPikPt2.PntLoc.Z)
                Dim dInrElv As Double = oPrdRes2.Value

                ' The Decimal counter keeps repeated steps such as 0.1 from drifting. With a start
                ' of 101, an end of 104 and a step of 1 it yields 101, 102, 103 and 104. With a
                ' positive step and a start above the end it yields nothing.
                For dActElv As Decimal = CDec(dSrtElv) To CDec(dEndElv) Step CDec(dInrElv)

                  Dim dEndDif As Double = dActElv - oPikPt1.PntLoc.Z
                  ' Offset from the begin point = run per unit × rise. With a rate of 25 and a
                  ' begin Z of 100.37, the elevation 101 gives 25 × 0.63 = 15.75 along the
                  ' azimuth.
                  Dim dPctOff As Double = dVerPct * dEndDif

                  Dim ptLoc As Point3d = SupExtMath.PntPolar(oPikPt1.PntLoc, dAzmTmp, dPctOff, Double.MinValue)

                  Dim oSurPnt As New SurveyPoint

                  oSurPnt.Point = "<Auto>"
                  oSurPnt.Northing = ptLoc.Y
                  oSurPnt.Easting = ptLoc.X
                  oSurPnt.Elevation = dActElv
                  oSurPnt.RawDescription = ""

                  oSurPnts.Add(oSurPnt)

                Next dActElv

                ' Points.Add returns the points it created; a count below the number requested
                ' triggers the error message.
                If Points.Add(oSurPnts, True, "").Count < oSurPnts.Count Then
                  SupExtEditor.EchoString(SupExtEditor.ActEdt(), _
                    "DS> Error Creating One or More Points !!!", True)
                End If

              End If
            End If
          End If
        End If
      End If

      ' The commit is reached on every path, including a cancel at any prompt.
      oTransact.Commit()

    End Using

  End Sub

#End Region

#Region "Calculate Inverse"

  ''' <summary>
  ''' The method keyword defaults to the last one stored and is saved as soon as it is accepted. Arc
  ''' and Radial run once. Normal repeats pairs of picks until one is cancelled, and Sequential
  ''' chains picks until one is cancelled.
  ''' </summary>
  Public Sub Inverse()

    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

    Using oTrans As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction

      Dim bRedraw As Boolean = False
      Dim sPntLoc As String = DotNetSupp.GenFormat.FormatStr( _
                        CInt(Application.GetSystemVariable("LUPREC")), True)

      Dim oPtkOpt1 As New PromptKeywordOptions(vbCrLf + "DS> Method ")
      oPtkOpt1.Keywords.Add("Arc")
      oPtkOpt1.Keywords.Add("Normal")
      oPtkOpt1.Keywords.Add("Radial")
      oPtkOpt1.Keywords.Add("Sequential")
      oPtkOpt1.Keywords.Default = CStr(DotNetSupp.GenRegistry.RegGetValue( _
                        "MapWorks", "PntMulCmd", "InvMth", "Normal"))

      Dim oPtrRes1 As PromptResult = SupExtEditor.ActEdt().GetKeywords(oPtkOpt1)

      ' The method is saved even if the later picks are cancelled.
      If oPtrRes1.Status = PromptStatus.OK Or oPtrRes1.Status = PromptStatus.Keyword Then

        '--Store method
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PntMulCmd", "InvMth", oPtrRes1.StringResult)

        '--Process keyword
        Select Case oPtrRes1.StringResult.ToUpper

#Region "ARC"

          Case "ARC"

            '--Pick center point
            Dim oPikPt1 As Points.PickPoint = Points.SelectPoint("DS> Hub Point:", Nothing)

            If oPikPt1.ValPik = True Then

              '--Enforce clockwise entry
              SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Designate pick points in clockwise order !!!", True)

              Dim oPikPt2 As Points.PickPoint = Points.SelectPoint("DS> 1st Point:", oPikPt1.PntLoc)

              If oPikPt2.ValPik = True Then

                Dim oPikPt3 As Points.PickPoint = Points.SelectPoint("DS> 2nd Point:", oPikPt1.PntLoc)

                If oPikPt3.ValPik = True Then

                  ' The two distances are measured from the hub to each end of the arc and
                  ' averaged. Their difference is reported as the variance.
                  Dim dRadLf2 As Double = SupExtMath.Distance(oPikPt1.PntLoc, _
                      oPikPt2.PntLoc, False)

                  Dim dRadRt2 As Double = SupExtMath.Distance(oPikPt1.PntLoc, _
                    oPikPt3.PntLoc, False)

                  Dim dAvgRad As Double = (dRadLf2 + dRadRt2) * 0.5
                  ' The arc's middle point is placed from the hub toward the midpoint of the
                  ' chord, at the average radius. ptCtrLoc is therefore a point on the arc, not
                  ' its centre.
                  Dim ptMidChd As Point3d = SupExtPoint3d.HalfWayTo(oPikPt2.PntLoc, _
                                                                    oPikPt3.PntLoc)
                  Dim ptCtrLoc As Point3d = SupExtMath.PntPolar(oPikPt1.PntLoc, _
                      SupExtMath.Azimuth(oPikPt1.PntLoc, ptMidChd), _
                      dAvgRad, Double.MinValue)

                  SupExtEditor.EchoString(SupExtEditor.ActEdt(), _
                        "DS> Radius Variance " + DotNetSupp.GenDouble.Variance(dRadLf2, dRadRt2).ToString("0.0000") _
                        + "%, " + dAvgRad.ToString("0.0000") + " Average", True)

                  SupExtEditor.EchoString(SupExtEditor.ActEdt(), _
                      "DS> " + StrDup(25, "-"), True)

                  ' This uses the constructor that takes a start point, a point on the arc and an
                  ' end point. The order of the two picks sets which end every begin and end value
                  ' refers to.
                  Using oArcCrv As New CircularArc3d(oPikPt2.PntLoc, ptCtrLoc, oPikPt3.PntLoc)

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "ArcCot: " + _
                        ExtCircularArc.ArcCotangent(oArcCrv).ToString, True)

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "ArcLen: " + _
                        ExtCircularArc.ArcLength2D(oArcCrv).ToString, True)

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "ArcMid: " + _
                        SupExtPoint3d.ToStringXYZ(ExtCircularArc.ArcMidPoint(oArcCrv), ""), True)

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "BegAzi: " + _
                        DotNetSupp.GenFormat.FmtDmsAng(ExtCircularArc.BeginAzimuth(oArcCrv), 0), True)

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "BulFac: " + _
                        ExtCircularArc.BulgeFactor(oArcCrv).ToString, True)

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "ChdAzi: " + _
                        DotNetSupp.GenFormat.FmtDmsAng(ExtCircularArc.ChordAzimuth(oArcCrv), 0), True)

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "ChdBrg: " + _
                        DotNetSupp.GenFormat.FmtBearing( _
                        ExtCircularArc.ChordAzimuth(oArcCrv), 0, 0), True)

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "ChdLen: " + _
                        ExtCircularArc.ChordDistance(oArcCrv).ToString, True)

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "ChdMid: " + _
                        SupExtPoint3d.ToStringXYZ(ExtCircularArc.ChordMidPoint(oArcCrv), ""), True)

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "CrvDir: " + _
                        DotNetSupp.GenFormat.FmtDmsAng(ExtCircularArc.CurveDirection(oArcCrv), 0), True)

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DegCrv: " + _
                        ExtCircularArc.DegreeOfCurve(oArcCrv).ToString, True)

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "EndAzi: " + _
                        DotNetSupp.GenFormat.FmtDmsAng(ExtCircularArc.EndAzimuth(oArcCrv), 0), True)

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "ExtDis: " + _
                        ExtCircularArc.ExternalDistance(oArcCrv).ToString, True)

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "IntAng: " + _
                        ExtCircularArc.InteriorAngle(oArcCrv).ToString, True)

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "MidOrd: " + _
                        ExtCircularArc.MiddleOrdinate(oArcCrv).ToString, True)

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "PntInt: " + _
                        SupExtPoint3d.ToStringXYZ(ExtCircularArc.PointOfIntersection(oArcCrv), ""), True)

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "RadLen: " + _
                        oArcCrv.Radius.ToString, True)

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "SecAre: " + _
                        ExtCircularArc.SecantArea(oArcCrv).ToString, True)

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "SegAre: " + _
                        ExtCircularArc.SegmentArea(oArcCrv).ToString, True)

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "TanLen: " + _
                        ExtCircularArc.TangentLength(oArcCrv).ToString, True)

                  End Using
                End If
              End If
            End If

#End Region

#Region "NORMAL"

          ' Each pass picks a pair of points. If either point lies outside the current view
          ' extents, the view is zoomed to both. The pair is then passed to InversePoint,
          ' InverseMiddle and InversePoint again, and a temporary vector is drawn between them.
          Case "NORMAL"

            Dim bFinish As Boolean = False

            Do Until bFinish = True

              Dim oPikPt1 As Points.PickPoint = Points.SelectPoint("DS> First Point:", Nothing)

              If oPikPt1.ValPik = True Then

                Dim oPikPt2 As Points.PickPoint = Points.SelectPoint("DS> Second Point:", _
                                                               oPikPt1.PntLoc)

                If oPikPt2.ValPik = True Then

                  Dim extActPrj As Extents3d = SupExtEditor.Extents(SupExtEditor.ActEdt())

                  If Not SupExtExtents3d.Encloses(extActPrj, oPikPt1.PntLoc, True) Or _
                                        Not SupExtExtents3d.Encloses(extActPrj, oPikPt2.PntLoc, True) Then
                    SupExtEditor.ZoomWindow(SupExtEditor.ActEdt(), oPikPt1.PntLoc, _
                        oPikPt2.PntLoc, 0.1F)
                  End If

                  InversePoint(oPikPt1.PntNam, oPikPt1.PntLoc)

                  InverseMiddle(oPikPt1.PntLoc, oPikPt2.PntLoc)

                  InversePoint(oPikPt2.PntNam, oPikPt2.PntLoc)

                  ' bRedraw makes the single redraw at the end clear these temporary vectors.
                  SupExtEditor.ActEdt().DrawVector(oPikPt1.PntLoc, oPikPt2.PntLoc, 1, True)

                  bRedraw = True

                Else
                  bFinish = True
                End If
              Else
                bFinish = True
              End If

            Loop

#End Region

#Region "RADIAL"

          Case "RADIAL"

            ' The hub location is used for every target point selected after it.
            Dim oPikPt1 As Points.PickPoint = Points.SelectPoint("DS> Hub Point:", Nothing)

            If oPikPt1.ValPik = True Then

              SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Designate Target Points ...", True)

              Dim oSurPnts As List(Of SurveyPoint) = Points.SelectPoints("")

              If oSurPnts.Count > 0 Then

                SupExtEditor.EchoString(SupExtEditor.ActEdt(), _
                                        StrDup(50, "-"), True)

                For Each oSurPnt As SurveyPoint In oSurPnts

                  ' The hub is passed again for each target, so every dashed block in the output
                  ' stands alone.
                  InversePoint(oPikPt1.PntNam, oPikPt1.PntLoc)

                  InverseMiddle(oPikPt1.PntLoc, oSurPnt.Location)

                  InversePoint(oSurPnt.Point, oSurPnt.Location)

                  SupExtEditor.EchoString(SupExtEditor.ActEdt(), _
                                          StrDup(50, "-"), _
                                          True)

                Next

              End If

            End If

#End Region

#Region "SEQUENTIAL"

          ' Each new pick is inversed against the previous one, and each leg is added to a running
          ' total. Legs of 10 and 15 give a total of 25.
          Case "SEQUENTIAL"

            Dim oPikPt1 As Points.PickPoint = Points.SelectPoint("DS> First Point:", Nothing)

            If oPikPt1.ValPik = True Then

              Dim dTotDis As Double = 0.0#
              Dim bFinish As Boolean = False

              Do Until bFinish = True

                Dim oPikPt2 As Points.PickPoint = Points.SelectPoint("DS> Next Point:", _
                                                              oPikPt1.PntLoc)

                If oPikPt2.ValPik = True Then

                  Dim extActPrj As Extents3d = SupExtEditor.Extents(SupExtEditor.ActEdt())

                  If Not SupExtExtents3d.Encloses(extActPrj, oPikPt1.PntLoc, True) Or _
                                        Not SupExtExtents3d.Encloses(extActPrj, oPikPt2.PntLoc, True) Then

                    SupExtEditor.ZoomWindow(SupExtEditor.ActEdt(), _
                        oPikPt1.PntLoc, oPikPt2.PntLoc, 0.1F)

                  End If

                  InversePoint(oPikPt1.PntNam, oPikPt1.PntLoc)

                  InverseMiddle(oPikPt1.PntLoc, oPikPt2.PntLoc)

                  InversePoint(oPikPt2.PntNam, oPikPt2.PntLoc)

                  dTotDis += SupExtMath.Distance(oPikPt1.PntLoc, _
                                                 oPikPt2.PntLoc, False)

                  SupExtEditor.ActEdt().DrawVector(oPikPt1.PntLoc, oPikPt2.PntLoc, 1, True)

                  '--Set for next entry
                  oPikPt1 = oPikPt2

                  bRedraw = True

                Else
                  bFinish = True
                End If

              Loop

              ' The total is shown even when no leg was completed, in which case it is 0.
              SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Total Distance: " + dTotDis.ToString, True)

            End If

#End Region

        End Select

      End If

      '--Redraw screen
      If bRedraw = True Then SupExtEditor.Redraw(SupExtEditor.ActEdt(), Nothing, 1)

      ' The commit runs whatever method was chosen or cancelled.
      oTrans.Commit()
    End Using

  End Sub

#End Region

End Module
