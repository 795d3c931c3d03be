' Two interactive commands for survey points. Elevation has the user select points and shows their
' current elevation range. It then sets new elevations by a typed value, by object snap, relative
' to a reference point, from a chosen surface, or by a vertical offset, and every change goes
' through SetElevation. GroupCommands highlights, lists or purges point groups whose names match a
' wildcard, or sorts selected points into groups above, below or equal to a surface. Each command
' saves the option the user picks in the registry and offers it as the default next time, and does
' its work inside one transaction that is committed at the end.
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports System.Text
Imports DotNetSupp
Partial Public Module PntCmdUtils

#Region "External Elevations"

  Public Sub Elevation()
    Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    ' The transaction is committed at the end even when the user cancels a prompt, because in that
    ' case no SetElevation call has run.
    Using _trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      Dim _selPnts As List(Of SurveyPoint) = SelectPoints("")
      If _selPnts.Count > 0 Then
        ' The minimum and maximum start at the opposite extremes, so the first point sets both.
        ' For points at 10.5 and 12.25 the echo reads "10.50 > 12.25".
        Dim _minElv As Double = Double.MaxValue
        Dim _maxElv As Double = Double.MinValue
        For Each _sPnt As SurveyPoint In _selPnts
          _minElv = Math.Min(_minElv, _sPnt.Elevation)
          _maxElv = Math.Max(_maxElv, _sPnt.Elevation)
        Next
        Dim _curRng As String = Format(_minElv, "0.00") & " > " & Format(_maxElv, "0.00")
        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Range: " & _curRng, True)
        Dim _pKO As New PromptKeywordOptions(vbNewLine & "DS> Set Elevations:")
        _pKO.Keywords.Add("Absolute")
        _pKO.Keywords.Add("Objects")
        _pKO.Keywords.Add("Relative")
        _pKO.Keywords.Add("Surface")
        _pKO.Keywords.Add("Vertical")
        ' AllowNone lets Enter accept the stored default, which falls back to Vertical the first
        ' time. The check below therefore accepts both OK and Keyword.
        _pKO.AllowNone = True
        _pKO.Keywords.Default = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", "PntEdtElv", "MthOpt", "Vertical"))
        Dim _pKR As PromptResult = SupExtEditor.ActEdt.GetKeywords(_pKO)
        If _pKR.Status = PromptStatus.OK Or _pKR.Status = PromptStatus.Keyword Then
          Call DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PntEdtElv", "MthOpt", _pKR.StringResult)
          Select Case _pKR.StringResult
            Case Is = "Absolute"
              Dim _pdO As New PromptDoubleOptions(vbNewLine & "DS> New Elevation:")
              Dim _pdR As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(_pdO)
              If _pdR.Status = PromptStatus.OK Then
                For Each _sp As SurveyPoint In _selPnts
                  Call SetElevation(_sp, _pdR.Value)
                Next
              End If
            Case Is = "Objects"
              For Each _sp As SurveyPoint In _selPnts
                ' Each point asks for its own object snap, starting from its current location. If
                ' the snap is not valid, that point is left unchanged.
                Dim _loc As Point3d = SupExtEditor.GetOsnap(SupExtEditor.ActEdt, _sp.Location, "", False)
                If SupExtPoint3d.IsValid(_loc) Then Call SetElevation(_sp, _loc.Z)
              Next
            Case Is = "Relative"
              ' The relative mode is stored under its own registry value, and Grade is the
              ' default.
              Dim _oO As String = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", "PntEdtElv", "RelOpt", "Grade"))
              Dim _refPnt As PickPoint = SelectPoint("DS> Reference Point:", Nothing)
              If _refPnt.ValPik = True Then
                Dim _done As Boolean = False
                ' The loop asks again whenever the user types a keyword to switch mode, and the
                ' prompt text follows the new mode. It ends only when a value is applied or the
                ' user cancels.
                While _done = False
                  Dim _prompt As String = ""
                  Select Case _oO
                    Case Is = "Grade"
                      _prompt = "Percent Grade"
                    Case Is = "Ratio"
                      _prompt = "Ratio To One"
                    Case Is = "Slope"
                      _prompt = "Degree of Slope"
                    Case Is = "Vertical"
                      _prompt = "Vertical Difference"
                  End Select
                  Dim _pdO As New PromptDoubleOptions(vbNewLine & "DS> " & _prompt & ":")
                  _pdO.Keywords.Add("Grade")
                  _pdO.Keywords.Add("Slope")
                  _pdO.Keywords.Add("Ratio")
                  _pdO.Keywords.Add("Vertical")
                  _pdO.Keywords.Default = _oO
                  ' Zero is refused here, which also keeps the Ratio case from dividing by zero.
                  _pdO.AllowZero = False
                  Dim _pdR As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(_pdO)
                  If _pdR.Status = PromptStatus.Keyword Then
                    _oO = _pdR.StringResult
                  ElseIf _pdR.Status = PromptStatus.OK Then
                    For Each _sp As SurveyPoint In _selPnts
                      ' Each point's new elevation is the reference Z plus a rise taken from its
                      ' distance to the reference point. For a distance of 50: Grade 2 adds 1.0,
                      ' Ratio 4 adds 12.5, and Slope 45 adds 50 because tan 45° is 1. Vertical
                      ' adds the typed value whatever the distance.
                      Dim _hDist As Double = SupExtPoint3d.DistanceTo(_refPnt.PntLoc, _sp.Location, False)
                      Dim _nEl As Double = _refPnt.PntLoc.Z
                      Select Case _oO
                        Case Is = "Grade"
                          _nEl += _hDist * (_pdR.Value / 100)
                        Case Is = "Ratio"
                          _nEl += _hDist / _pdR.Value
                        Case Is = "Slope"
                          _nEl += _hDist * Math.Tan(DotNetSupp.GenDouble.ToRadians(_pdR.Value))
                        Case Is = "Vertical"
                          _nEl += _pdR.Value
                      End Select
                      ' A point is written only when its new elevation differs from the current Z.
                      If _sp.Location.Z.Equals(_nEl) = False Then
                        Call SetElevation(_sp, _nEl)
                      End If
                    Next
                    _done = True
                  ElseIf _pdR.Status = PromptStatus.Cancel Then
                    _done = True
                  End If
                End While
              End If
              ' The last relative mode is saved even if the reference pick failed or the user
              ' cancelled.
              Call DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PntEdtElv", "RelOpt", _oO)
            Case Is = "Surface"
              Dim _sNL As New List(Of String)(SupExtDictionary.KeyArray(Surfaces.GetNameDict))
              If _sNL.Count > 0 Then
                Dim _snm As String = ""
                If _sNL.Count > 1 Then
                  Call SupExtEditor.ShowTextScreen(SupExtEditor.ActEdt)
                  Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "Defined Surfaces:", True)
                  ' The list is numbered from 1 for display, so the chosen number is turned back
                  ' into a zero-based index by subtracting one.
                  For _i As Integer = 1 To _sNL.Count
                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt, _i.ToString.PadLeft(3) & ". " & _sNL.Item(_i - 1), True)
                  Next
                  Dim _pIO As New PromptIntegerOptions(vbNewLine & "DS> Surface:")
                  _pIO.LowerLimit = 1
                  _pIO.UpperLimit = _sNL.Count
                  Dim _pIR As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(_pIO)
                  If _pIR.Status = PromptStatus.OK Then
                    _snm = _sNL.Item(_pIR.Value - 1)
                  End If
                Else
                  _snm = _sNL.Item(0)
                  Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Only one surface, selection automatic.", True)
                End If
                ' The surface name stays empty if the user cancels the number prompt, and in that
                ' case no point is updated.
                If DotNetSupp.GenStrings.IsValid(_snm) Then
                  Dim _pnts As New List(Of Point3d)
                  For Each _sp As SurveyPoint In _selPnts
                    _pnts.Add(_sp.Location)
                  Next
                  ' The following loop reads the Z values back from _pnts using the same index as
                  ' _selPnts, so both lists must keep the same order and length.
                  Call Surfaces.ElevatePoints(_pnts, _snm)
                  For _i As Integer = 0 To _selPnts.Count - 1
                    Call SetElevation(_selPnts.Item(_i), _pnts.Item(_i).Z)
                  Next
                  Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & _pnts.Count & ") Points Updated.", True)
                End If
              Else
                Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Surfaces Defined !!!", True)
              End If
            Case Is = "Vertical"
              Dim _pdO As New PromptDoubleOptions(vbNewLine & "DS> Vert Offset:")
              ' Zero is refused because a zero offset would change nothing.
              _pdO.AllowZero = False
              Dim _pdR As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(_pdO)
              If _pdR.Status = PromptStatus.OK Then
                For Each _sp As SurveyPoint In _selPnts
                  ' The offset is added to each point's own current elevation, so points keep
                  ' their differences from one another.
                  Call SetElevation(_sp, _sp.Elevation + _pdR.Value)
                Next
              End If
          End Select
        End If
      End If
      _trn.Commit()
    End Using
  End Sub

#End Region

#Region "External Groups"

  Public Sub GroupCommands()
    Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    Dim _RegPnt As String = "PntGrpCmd"
    Dim _pKO As New PromptKeywordOptions(vbNewLine & "DS> Option ")
    _pKO.Keywords.Add("Highlight")
    _pKO.Keywords.Add("Numbers")
    _pKO.Keywords.Add("Purge")
    _pKO.Keywords.Add("Surface")
    ' The option stored for this command defaults to Numbers.
    _pKO.Keywords.Default = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", _RegPnt, "PriOpt", "Numbers"))
    Dim _pKR As PromptResult = SupExtEditor.ActEdt.GetKeywords(_pKO)
    ' No AllowNone is set, so only an OK result goes on to the transaction.
    If _pKR.Status = PromptStatus.OK Then
      Call DotNetSupp.GenRegistry.RegPutValue("MapWorks", _RegPnt, "PriOpt", _pKR.StringResult)
      Using _trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        Select Case _pKR.StringResult
          Case Is = "Highlight"
            Dim _grpIds As New List(Of ObjectId)
            Dim _pStrNameO As New PromptStringOptions(vbNewLine & "DS> Groups Matching:")
            _pStrNameO.DefaultValue = "*"
            Dim _pStrNameR As PromptResult = SupExtEditor.ActEdt.GetString(_pStrNameO)
            If _pStrNameR.Status = PromptStatus.OK Then
              Dim _match As String = _pStrNameR.StringResult
              For Each _grpNam As String In GroupNames()
                ' Highlight upper-cases both sides before the Like test, so its match ignores
                ' case. Numbers and Purge pass the names to Like exactly as given.
                If _grpNam.ToUpper Like _match.ToUpper Then
                  Dim _ids As List(Of ObjectId) = GroupObjectIds(_grpNam)
                  For Each _id As ObjectId In _ids
                    ' Object ids from every matching group are gathered into one list. The editor
                    ' selection is then set to that list in a single call.
                    Call SupExtObjectId.CheckAdd(_grpIds, _id)
                  Next
                End If
              Next
              Call SupExtEditor.SetSelection(SupExtEditor.ActEdt, _grpIds)
            End If
          Case Is = "Numbers"
            Dim _pStrNameO As New PromptStringOptions(vbNewLine & "DS> Groups Matching:")
            _pStrNameO.DefaultValue = "*"
            Dim _pStrNameR As PromptResult = SupExtEditor.ActEdt.GetString(_pStrNameO)
            If _pStrNameR.Status = PromptStatus.OK Then
              Dim _strList As New List(Of String)
              Dim _match As String = _pStrNameR.StringResult
              For Each _grpNam As String In GroupNames()
                If _grpNam Like _match Then
                  ' A group for which GroupRange returns an empty or invalid string is listed as
                  ' "(No Points)".
                  Dim _ptRng As String = GroupRange(_grpNam)
                  If DotNetSupp.GenStrings.IsValid(_ptRng) = False Then
                    _ptRng = "(No Points)"
                  End If
                  _strList.Add("DS> " & _grpNam & ": " & _ptRng)
                End If
              Next
              ' Every line shares the same prefix, so sorting orders the list by group name.
              Call _strList.Sort()
              For Each _ln As String In _strList
                Call SupExtEditor.EchoString(SupExtEditor.ActEdt, _ln, True)
              Next
            End If
          Case Is = "Purge"
            Dim _pStrNameO As New PromptStringOptions(vbNewLine & "DS> Groups Matching:")
            _pStrNameO.DefaultValue = "*"
            Dim _pStrNameR As PromptResult = SupExtEditor.ActEdt.GetString(_pStrNameO)
            If _pStrNameR.Status = PromptStatus.OK Then
              Dim _match As String = _pStrNameR.StringResult
              For Each _gn As String In GroupNames()
                If _gn Like _match Then
                  ' Every matching group is deleted, so accepting the default "*" removes all
                  ' groups.
                  Call GroupDelete(_gn)
                End If
              Next
            End If
          Case Is = "Surface"
            Dim _spnts As List(Of SurveyPoint) = SelectPoints("")
            If _spnts.Count > 0 Then
              Dim _si As Surfaces.SurfaceInfo = Surfaces.EditorSelect
              If _si.ValRes Then
                ' The drawing's decimal precision sets how close a point must be to the surface to
                ' count as equal.
                Dim _des As Integer = SupExtEditor.Decimals(SupExtEditor.ActEdt)
                Call Surfaces.Activate(_si.SurNam)
                Dim _grps As New Dictionary(Of String, List(Of String))
                Dim _grpNam As String = ""
                Dim _vDif As Double = 0.0
                Dim _sElv As Double = 0.0
                For Each _sp As SurveyPoint In _spnts
                  _grpNam = ""
                  _sElv = Surfaces.ElevAtPoint(_sp.Location, _si.SurNam)
                  _vDif = DotNetSupp.GenDouble.Subtract(_sp.Elevation, _sElv)
                  ' The difference is rounded first. With 2 decimals, 0.004 rounds to 0.00 and
                  ' goes to EQUALS, while 0.006 rounds to 0.01 and, being positive, goes to ABOVE.
                  If DotNetSupp.GenDouble.RoundTo(_vDif, _des).Equals(0.0) Then
                    _grpNam = _si.SurNam & "-EQUALS"
                  ElseIf _vDif > 0 Then
                    _grpNam = _si.SurNam & "-ABOVE"
                  ElseIf _vDif < 0 Then
                    _grpNam = _si.SurNam & "-BELOW"
                  End If
                  ' Point identifiers are collected per group name, so a group is created only for
                  ' a category that received at least one point.
                  If _grps.ContainsKey(_grpNam) = False Then
                    _grps.Add(_grpNam, New List(Of String)(New String() {_sp.Point}))
                  Else
                    _grps.Item(_grpNam).Add(_sp.Point)
                  End If
                Next
                If _grps.Count > 0 Then
                  For Each _key As KeyValuePair(Of String, List(Of String)) In _grps
                    ' Each group is added before its points are added to it.
                    Call GroupAdd(_key.Key)
                    Call GroupPointsAdd(_key.Key, _key.Value)
                  Next
                End If
              End If
            End If
        End Select
        ' One commit applies the edits from whichever option ran.
        _trn.Commit()
      End Using
    End If
  End Sub
#End Region

End Module
