Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Module PntCmdUtils

    ''' <summary>
    ''' Reports the survey points of the drawing on the command line: how many, the names in use,
    ''' the next free number and the northing, easting and elevation ranges.
    ''' </summary>
    Public Sub Status()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        ' The transaction covers the reads made by Points.GetAll and Points.GetNext. Nothing is
        ' written inside it, and it is committed at the end instead of being left to roll back on
        ' dispose.
        Using CurTrn As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim PntLst As List(Of SurveyPoint) = Points.GetAll
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Points in Drawing: " & PntLst.Count, True)
            ' With no points only the count is printed, so the starting values set below never
            ' reach the output.
            If PntLst.Count > 0 Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Point Names: " & Points.RangeString(PntLst), True)
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Next Point Number: " & Points.GetNext, True)
                ' Each minimum starts at Double.MaxValue and each maximum at Double.MinValue, so
                ' the first point replaces both. A single point at northing 100 reports "100.000
                ' to 100.000".
                Dim MinN As Double = Double.MaxValue, MaxN As Double = Double.MinValue
                Dim MinE As Double = Double.MaxValue, MaxE As Double = Double.MinValue
                Dim MinZ As Double = Double.MaxValue, MaxZ As Double = Double.MinValue
                For Each CurPnt As SurveyPoint In PntLst
                    MinN = Math.Min(MinN, CurPnt.Northing) : MaxN = Math.Max(MaxN, CurPnt.Northing)
                    MinE = Math.Min(MinE, CurPnt.Easting) : MaxE = Math.Max(MaxE, CurPnt.Easting)
                    MinZ = Math.Min(MinZ, CurPnt.Elevation) : MaxZ = Math.Max(MaxZ, CurPnt.Elevation)
                Next
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Northing: " & MinN.ToString("0.000") & " to " & MaxN.ToString("0.000"), True)
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Easting: " & MinE.ToString("0.000") & " to " & MaxE.ToString("0.000"), True)
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Elevation: " & MinZ.ToString("0.000") & " to " & MaxZ.ToString("0.000"), True)
            End If
            CurTrn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Asks for a point name and zooms the view onto that survey point.
    ''' </summary>
    Public Sub ZoomTo()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        Dim StrOpt As New PromptStringOptions(vbCrLf & "DS> Point Name: ")
        StrOpt.AllowSpaces = False
        Dim StrRes As PromptResult = SupExtEditor.ActEdt().GetString(StrOpt)
        ' A cancel, an empty answer or an answer of only spaces ends the command without a
        ' message. AllowSpaces False makes the space bar finish the entry.
        If StrRes.Status <> PromptStatus.OK OrElse StrRes.StringResult.Trim = "" Then Exit Sub
        Dim SvyPnt As SurveyPoint
        Using CurTrn As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' The name is trimmed before the lookup, and the same trimmed text is echoed if the
            ' lookup fails.
            SvyPnt = Points.GetPoint(StrRes.StringResult.Trim)
            CurTrn.Commit()
        End Using
        ' A lookup that returns Nothing and one that returns a point whose IsValid is false both
        ' count as not found.
        If SvyPnt Is Nothing OrElse Not SvyPnt.IsValid Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Point " & StrRes.StringResult.Trim & " Not Found !!!", True)
            Exit Sub
        End If
        ' A window of a few text heights around the point.
        Dim HlfWid As Double = Math.Max(SupExtDatabase.ActDbs.Textsize, 0.1) * 10.0
        Dim PntLoc As Point3d = SvyPnt.Location
        ' The half width is ten times TEXTSIZE, never less than 1. TEXTSIZE 2.5 gives 25, so the
        ' window is 50 by 50 and centred on the point, with both corners at the point's Z.
        SupExtEditor.ZoomWindow(SupExtEditor.ActEdt(), New Point3d(PntLoc.X - HlfWid, PntLoc.Y - HlfWid, PntLoc.Z),
                                New Point3d(PntLoc.X + HlfWid, PntLoc.Y + HlfWid, PntLoc.Z), 0.1F)
        ' Y is reported as northing and X as easting, to three decimals, as Status does.
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Point " & SvyPnt.Point & "  N: " & PntLoc.Y.ToString("0.000") &
                                "  E: " & PntLoc.X.ToString("0.000") & "  Z: " & PntLoc.Z.ToString("0.000"), True)
    End Sub

    ''' <summary>
    ''' Transparent point entry: asks for a point name and answers the running command's point
    ''' prompt with that survey point's location, X,Y for DimNum 2 and X,Y,Z for 3.
    ''' </summary>
    Public Sub TransCmd(ByVal DimNum As Integer)
        Dim StrOpt As New PromptStringOptions(vbCrLf & "DS> Point Name: ")
        StrOpt.AllowSpaces = False
        Dim StrRes As PromptResult = SupExtEditor.ActEdt().GetString(StrOpt)
        If StrRes.Status <> PromptStatus.OK OrElse StrRes.StringResult.Trim = "" Then Exit Sub
        Dim SvyPnt As SurveyPoint
        Using CurTrn As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' The lookup and the not-found handling are the same as in ZoomTo.
            SvyPnt = Points.GetPoint(StrRes.StringResult.Trim)
            CurTrn.Commit()
        End Using
        If SvyPnt Is Nothing OrElse Not SvyPnt.IsValid Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Point " & StrRes.StringResult.Trim & " Not Found !!!", True)
            Exit Sub
        End If
        Dim PntLoc As Point3d = SvyPnt.Location
        ' The "R" format with the invariant culture writes each value so that it parses back to
        ' the same double, always with a period as the decimal point. A locale comma would clash
        ' with the comma that separates coordinates. X 1234.5, Y 678.25 and Z 10 give
        ' "1234.5,678.25,10".
        Dim CrdStr As String = PntLoc.X.ToString("R", Globalization.CultureInfo.InvariantCulture) & "," &
                               PntLoc.Y.ToString("R", Globalization.CultureInfo.InvariantCulture)
        ' Any DimNum other than 3 sends X,Y only.
        If DimNum = 3 Then CrdStr &= "," & PntLoc.Z.ToString("R", Globalization.CultureInfo.InvariantCulture)
        ' The trailing carriage return ends the input, so the coordinate text answers the point
        ' prompt that is waiting.
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), CrdStr & vbCr, False, True, True)
    End Sub

End Module
