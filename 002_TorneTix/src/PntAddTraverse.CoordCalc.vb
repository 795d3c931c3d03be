' Computes survey coordinates for each row of the traverse grid and keeps the in-memory point list
' TrvPts in step with the grid. Set-point rows ("SP") store their typed coordinates into TrvPts.
' Traverse and sideshot rows ("TR", "SS") look up their occupied point, and their backsight point
' for angle types, in TrvPts. They reduce the shot to northing, easting and elevation, write those
' into the grid's raw coordinate cells and store the result under the foresight name. Because rows
' run top to bottom, a point stored by one row can serve as the occupied or backsight point of a
' later row.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp.GenConvert
Imports DotNetSupp.GenStrings

Partial Public Class PntAddTraverse
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recalculate the coordinates of the traverse data in the grid.
    ''' </summary>
    ''' <param name="Flag">Process all rows, or a specific row to, and including the row specified for the specific row.</param>
    ''' <remarks></remarks>
    Private Sub CoordCalc(Optional ByVal Flag As Integer = 0)
        Dim NewAng As Double
        Dim AngTyp As String
        Dim BakAzi As Double
        Dim BakPnt As String
        Dim OccPnt As String
        Dim OccNor As Double
        Dim OccEas As Double
        Dim OccElv As Double
        Dim StoPnt As String
        Dim NewNor As Double
        Dim NewEas As Double
        Dim SurHor As Double
        Dim VerAng As Double
        Dim LinDis As String
        Dim Vecs As Double
        Dim Vevs As Double
        Dim InsHgt As Double
        Dim RodHgt As Double
        Dim NewElv As Double
        Dim TrvPnt As SurveyPoint
        Dim RowCtr As Integer
        Dim AddPnt As SurveyPoint
        Dim AllPnt As List(Of SurveyPoint)

        'update the drawing scalar
        DisScl.Tag = CDbl(DisScl.Text)

        ' Seeds the working list from every stored point only when it is empty, so later calls
        ' keep points computed earlier rather than reloading them.
        If TrvPts.Count = 0 Then
            AllPnt = Points.GetAll
            If AllPnt.Count > 0 Then
                TrvPts.AddRange(AllPnt.ToArray)
            End If
        End If

        Dim StrRow As Integer
        Dim EndRow As Integer
        ' A positive Flag is a one-based row number and only that single row is recalculated (Flag
        ' 3 gives rows 2 to 2); zero runs every row.
        If Flag > 0 Then
            StrRow = Flag - 1
            EndRow = Flag - 1
        Else
            StrRow = 0
            EndRow = WrkGrd.Rows.Count - 1
        End If

        ' Progress is shown only for the full pass; ProgressBump and ProgressStop below use the
        ' same test, so a single-row call touches none of them.
        If Flag = 0 Then ProgressInit(ActEdt(), "Processing:", EndRow - StrRow + 1)

        ' Column autosizing is switched off for the loop so writing cells does not resize the grid
        ' on each change; Fill mode is restored after it.
        WrkGrd.SuspendLayout()

        For ColCtr = 0 To WrkGrd.ColumnCount - 1
            WrkGrd.Columns(ColCtr).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        Next

        WrkGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None

        For RowCtr = StrRow To EndRow
            ' Hidden rows are skipped entirely and do not bump the progress count.
            If WrkGrd.Rows(RowCtr).Visible Then
                Select Case Trim$(WrkGrd.Item("ShtCod", RowCtr).Value)
                    Case "SP"
                        'save the new point into the traverse database table
                        StoPnt = Trim$(WrkGrd.Item("StoPnt", RowCtr).Value)

                        ' An existing point of the same name is overwritten, so re-entering a set
                        ' point moves it rather than duplicating it. Val turns non-numeric text
                        ' into 0 here.
                        Dim FndInd As Integer = PointList.IndexOf(TrvPts, StoPnt)
                        If FndInd > -1 Then
                            TrvPnt = TrvPts(FndInd)
                            TrvPnt.Northing = Val(Trim$(WrkGrd.Item("RawNor", RowCtr).Value))
                            TrvPnt.Easting = Val(Trim$(WrkGrd.Item("RawEas", RowCtr).Value))
                            TrvPnt.Elevation = Val(Trim$(WrkGrd.Item("RawElv", RowCtr).Value))
                            ' The edited point is assigned back at its index so the list holds the
                            ' new values.
                            TrvPts(FndInd) = TrvPnt
                        Else
                            AddPnt = New SurveyPoint
                            AddPnt.Point = Trim$(WrkGrd.Item("StoPnt", RowCtr).Value)
                            AddPnt.Northing = WrkGrd.Item("RawNor", RowCtr).Value
                            AddPnt.Easting = WrkGrd.Item("RawEas", RowCtr).Value

                            ' A new point takes an elevation only when the cell passes IsValid;
                            ' otherwise its elevation is not set.
                            If IsValid(Trim$(WrkGrd.Item("RawElv", RowCtr).Value)) Then
                                AddPnt.Elevation = WrkGrd.Item("RawElv", RowCtr).Value
                            End If

                            TrvPts.Add(AddPnt)
                        End If

                    ' Raw cells are blanked first, so a row whose occupied or backsight point
                    ' cannot be found, or whose angle type is unknown, ends with empty coordinates
                    ' rather than stale ones.
                    Case "TR", "SS"
                        'clear out the target fields
                        WrkGrd.Item("RawNor", RowCtr).Value = ""
                        WrkGrd.Item("RawEas", RowCtr).Value = ""
                        WrkGrd.Item("RawElv", RowCtr).Value = ""

                        OccPnt = Trim$(WrkGrd.Item("OccPnt", RowCtr).Value)
                        Dim FndInd As Integer = PointList.IndexOf(TrvPts, OccPnt)
                        ' If the occupied point is not in TrvPts, nothing more is done for this
                        ' row.
                        If FndInd > -1 Then
                            Dim GoodPnt As Boolean = True
                            OccNor = TrvPts(FndInd).Northing
                            OccEas = TrvPts(FndInd).Easting
                            OccElv = TrvPts(FndInd).Elevation

                            'get the horizontal angle type
                            AngTyp = Trim$(WrkGrd.Item("AngTyp", RowCtr).Value)

                            'get the horizontal angle
                            Select Case AngTyp
                                Case "AZ"
                                    NewAng = Dms2DD(Trim$(WrkGrd.Item("HorAng", RowCtr).Value))

                                Case "NE", "SE", "SW", "NW"
                                    ' A quadrant bearing is rebuilt as first letter, angle text,
                                    ' last letter; type "SW" with angle text A becomes "S" & A &
                                    ' "W" before conversion to an azimuth.
                                    NewAng = Brg2Az(Strings.Left(AngTyp, 1) & Trim$(WrkGrd.Item("HorAng", RowCtr).Value) & Strings.Right(AngTyp, 1))

                                Case "AL", "AR", "DL", "DR"
                                    'get the previous point - from the next point
                                    BakPnt = Trim$(WrkGrd.Item("BakPnt", RowCtr).Value)
                                    ' The backsight must already be in TrvPts, so it has to be a
                                    ' set point or a point computed by an earlier row.
                                    FndInd = PointList.IndexOf(TrvPts, BakPnt)

                                    If FndInd = -1 Then
                                        GoodPnt = False
                                    Else
                                        'calculate the forward azimuth from the survey data
                                        Dim OccPnt3d As New Point3d(OccEas, OccNor, 0.0)
                                        Dim StoPnt3d As Point3d = TrvPts(FndInd).Location

                                        ' BakAzi is the direction from the occupied point toward
                                        ' the backsight; the angle types below turn from this
                                        ' line.
                                        BakAzi = Azimuth(OccPnt3d, StoPnt3d)

                                        'get the horizontal angle
                                        Dim SurAng As String = Trim$(WrkGrd.Item("HorAng", RowCtr).Value)
                                        SurHor = Dms2DD(SurAng)
                                        Select Case AngTyp
                                            ' With BakAzi 200 and horizontal angle 90: AL gives
                                            ' 200 + 270 = 470, reduced to 110 below; AR gives 290;
                                            ' DL gives 290; DR gives 470, reduced to 110. The
                                            ' deflection types add 180 to turn from the
                                            ' prolongation of the back line.
                                            Case "AL"
                                                'backsight azimuth, minus horizontal angle and circle
                                                NewAng = BakAzi + (360 - SurHor)

                                            Case "AR"
                                                'backsight azimuth, plus horizontal angle
                                                NewAng = BakAzi + SurHor

                                            Case "DL"
                                                'backsight backazi, minus horizontal angle
                                                NewAng = BakAzi + 180 - SurHor

                                            Case "DR"
                                                'backsight backazi, plus horizontal angle
                                                NewAng = BakAzi + 180 + SurHor

                                        End Select

                                    End If

                                ' Any other angle-type text marks the shot unusable; NewAng then
                                ' keeps the previous row's value, which goes unused because
                                ' GoodPnt is False.
                                Case Else
                                    GoodPnt = False

                            End Select

                            ' One full circle is taken off when the sum passes 360; the sine and
                            ' cosine below give the same result for any whole-circle offset.
                            If NewAng > 360 Then NewAng -= 360

                            If GoodPnt Then
                                'get the vertical angle
                                Dim VerTxt As String = Trim$(WrkGrd.Item("VerAng", RowCtr).Value)
                                ' The vertical angle becomes a zenith angle: blank means level
                                ' (90), "+" marks an angle above horizontal and "-" one below, so
                                ' "+10" gives 80 and "-10" gives 100; bare text is taken as a
                                ' zenith angle already.
                                If VerTxt = "" Then
                                    VerAng = 90
                                ElseIf Strings.Left(VerTxt, 1) = "+" Then
                                    VerAng = 90 - Dms2DD(Strings.Right(VerTxt, Len(VerTxt) - 1))
                                ElseIf Strings.Left(VerTxt, 1) = "-" Then
                                    VerAng = 90 + Dms2DD(Strings.Right(VerTxt, Len(VerTxt) - 1))
                                Else
                                    VerAng = Dms2DD(VerTxt)
                                End If

                                LinDis = Trim$(WrkGrd.Item("SlpDis", RowCtr).Value)

                                ' The constant converts degrees to radians. Horizontal distance is
                                ' slope distance times the sine of the zenith angle, then scaled
                                ' by DisScl; the vertical part uses the cosine and is not scaled.
                                ' Zenith 60, slope 100, scale 1 gives 86.60 horizontal and 50.00
                                ' vertical.
                                Vecs = Math.Abs(Math.Sin((VerAng) * 0.017453292519943295) * LinDis) * DisScl.Tag
                                ' The exact-90 case forces the rise to zero instead of relying on
                                ' cos(90°) in floating point, which is a tiny non-zero number.
                                If VerAng = 90 Then
                                    'this shot is perfectly horizontal, no Vevs should be used
                                    Vevs = 0
                                Else
                                    Vevs = Math.Cos(VerAng * 0.017453292519943295) * LinDis
                                End If

                                InsHgt = Val(WrkGrd.Item("InsHgt", RowCtr).Value)
                                RodHgt = Val(WrkGrd.Item("RodHgt", RowCtr).Value)

                                ' Azimuth runs clockwise from north, so northing uses cosine and
                                ' easting sine; azimuth 90 with 86.60 horizontal adds 86.60 to
                                ' easting and nothing to northing.
                                NewNor = OccNor + (Vecs * Math.Cos((NewAng) * 0.017453292519943295))
                                NewEas = OccEas + (Vecs * Math.Sin((NewAng) * 0.017453292519943295))
                                ' Both heights are taken as absolute values: instrument height
                                ' raises the result, rod height lowers it. Occupied elevation 100,
                                ' rise 50, instrument 1.5, rod 2.0 gives 149.5.
                                NewElv = OccElv + Vevs + (1.0 * Math.Abs(InsHgt)) - (1.0 * Math.Abs(RodHgt))

                                WrkGrd.Item("RawNor", RowCtr).Value = NewNor
                                WrkGrd.Item("RawEas", RowCtr).Value = NewEas
                                WrkGrd.Item("RawElv", RowCtr).Value = NewElv

                                'save the new point into the traverse database table
                                StoPnt = Trim$(WrkGrd.Item("StoPnt", RowCtr).Value)
                                ' The computed foresight point replaces any entry of the same name
                                ' or is appended, making it available to later rows as an occupied
                                ' or backsight point.
                                FndInd = PointList.IndexOf(TrvPts, StoPnt)
                                If FndInd > -1 Then
                                    TrvPnt = TrvPts(FndInd)
                                    TrvPnt.Northing = NewNor
                                    TrvPnt.Easting = NewEas
                                    TrvPnt.Elevation = NewElv
                                    TrvPts(FndInd) = TrvPnt
                                Else
                                    'create a new survey point
                                    TrvPnt = New SurveyPoint
                                    TrvPnt.Point = StoPnt
                                    TrvPnt.Northing = NewNor
                                    TrvPnt.Easting = NewEas
                                    TrvPnt.Elevation = NewElv
                                    TrvPts.Add(TrvPnt)
                                End If
                            End If
                        End If
                End Select
                ' Bumped once per visible row, whatever its shot code.
                If Flag = 0 Then ProgressBump(ActEdt())
            End If
        Next

        ' Restores Fill sizing at both grid and column level now that every cell value is written.
        WrkGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

        For ColCtr = 0 To WrkGrd.ColumnCount - 1
            WrkGrd.Columns(ColCtr).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Next

        WrkGrd.ResumeLayout()

        If Flag = 0 Then ProgressStop(ActEdt())

    End Sub
End Class
