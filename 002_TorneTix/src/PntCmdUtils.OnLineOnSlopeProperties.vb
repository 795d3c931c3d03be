' Three interactive survey-point commands are defined here, and each one runs inside a single
' database transaction. OnLine and OnSlope have the user pick a begin and an end point through
' Points.SelectPoint, draw temporary guide graphics, build SurveyPoint objects and hand them to
' Points.Add. Properties takes a selection of existing points and changes the layer, rotation or
' scale of their block references. Prompt defaults are read from GenRegistry values and each
' accepted answer is written back, so the next run offers the user's previous answer. OnLine and
' OnSlope remove their temporary graphics with DrawClear once the transaction has committed.
Imports Autodesk.AutoCAD.ApplicationServices
Imports DotNetSupp
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Partial Public Module PntCmdUtils

    ''' <summary>
    ''' Creates any number of points along the plan direction from a begin pick toward an end pick.
    ''' Each point is placed at a horizontal distance the user enters, and its elevation is
    ''' interpolated from the rise between the two picks.
    ''' </summary>
    Public Sub OnLine()
        'Collaborate With Editor
        DrawClear(ActEdt())
        SetCommandHelp(ActEdt(), "")
        'Collaborate With Database
        Dim objTrans As Transaction = ActDbs().TransactionManager.StartTransaction

        ' The transaction is committed on every path, including an early exit after a failed pick,
        ' so nothing done inside it is rolled back.
        Using objTrans
            'Select The Begin Point
            Dim objPntBeg As Points.PickPoint = Points.SelectPoint("DS> Begin Point:", Nothing)
            ' Without a valid begin pick the command skips straight to the commit and the final
            ' DrawClear.
            If objPntBeg.ValPik Then
                'Select The End Point
                Dim objPntEnd As Points.PickPoint = Points.SelectPoint("DS> Ending Point:", objPntBeg.PntLoc)
                If objPntEnd.ValPik Then
                    'Set Up The Drawing Part
                    Dim dblAng As Double = Azimuth(objPntBeg.PntLoc, objPntEnd.PntLoc)
                    ' The two Distance calls differ only in their flag. The False result, dblHrz,
                    ' is the divisor for every interpolated elevation below.
                    Dim dblSlp As Double = Distance(objPntBeg.PntLoc, objPntEnd.PntLoc, True)
                    Dim dblHrz As Double = Distance(objPntBeg.PntLoc, objPntEnd.PntLoc, False)
                    Dim dblVrt As Double = objPntEnd.PntLoc.Z - objPntBeg.PntLoc.Z
                    ' The echoed line names the picks as begin>end and shows the slope, horizontal
                    ' and vertical figures to three decimals.
                    EchoString(ActEdt(), "(" & objPntBeg.PntNam & ">" & objPntEnd.PntNam & ")  " & _
                               "S:" & dblSlp.ToString("0.000") & "  " & _
                               "H:" & dblHrz.ToString("0.000") & "  " & _
                               "V:" & dblVrt.ToString("0.000"), True)
                    ' These guide graphics stay on screen through the whole prompt loop and are
                    ' only removed by the DrawClear at the end.
                    DrawLine(ActEdt(), objPntBeg.PntLoc, objPntEnd.PntLoc, 7)
                    DrawTriangle(ActEdt(), objPntBeg.PntLoc, 8)
                    DrawArrow(ActEdt(), objPntEnd.PntLoc, dblAng, 8)
                    'Create Point List
                    Dim lstPnt As New List(Of SurveyPoint)
                    'Start The Prompt Loop
                    Dim blnDon As Boolean = False
                    ' Each pass asks for one distance. The loop ends only when GetDistance returns
                    ' a status other than OK, such as Enter on an empty prompt (allowed by
                    ' AllowNone) or a cancel, and the points gathered up to then are still
                    ' created.
                    Do
                        Dim objPmp As New PromptDistanceOptions(vbCrLf & "DS> Horizontal Distance:")
                        objPmp.AllowNone = True
                        objPmp.UseBasePoint = True
                        ' The base point is the begin point with Z forced to 0, so the distance
                        ' entered by picking is measured from the begin point in plan.
                        objPmp.BasePoint = New Point3d(objPntBeg.PntLoc.X, objPntBeg.PntLoc.Y, 0)
                        Dim objRes As PromptDoubleResult = ActEdt().GetDistance(objPmp)
                        If objRes.Status = PromptStatus.OK Then
                            'Get The Point On The Line 
                            Dim objPWL As Point3d = PntPolar(objPntBeg.PntLoc, dblAng, objRes.Value, Double.MinValue)
                            'Compute The Point On The Slope From The Vertical Ratio
                            Dim objPtl As New SurveyPoint
                            ' Every created point gets the same "<Auto>" point value and takes its
                            ' Y as northing and its X as easting.
                            objPtl.Point = "<Auto>"
                            objPtl.Northing = objPWL.Y
                            objPtl.Easting = objPWL.X
                            ' Elevation is interpolated by the ratio of the entered distance to
                            ' dblHrz. With dblHrz 100, dblVrt 2.0 and an entry of 25, the point
                            ' gets 0.5 added. Coincident picks make dblHrz zero and the quotient
                            ' non-finite.
                            objPtl.Elevation = objPWL.Z + (dblVrt * (objRes.Value / dblHrz))
                            objPtl.RawDescription = objPntBeg.PntNam & ":" & objPntEnd.PntNam & "@" & objRes.Value.ToString("0.00")
                            'Draw (Finishing Touches)
                            DrawDot(ActEdt(), objPtl.Location, 8)
                            ' UpdateScreen shows each new dot before the next distance prompt
                            ' appears.
                            ActEdt().UpdateScreen()
                            'Add Point To List
                            lstPnt.Add(objPtl)
                        Else
                            blnDon = True
                        End If
                    Loop Until blnDon
                    'Create The Points
                    If Points.Add(lstPnt, True, "").Count < lstPnt.Count Then
                        ' Points.Add returns a collection whose Count is compared with the number
                        ' submitted. A shortfall is only reported, and the points that were
                        ' created stay in the drawing.
                        EchoString(ActEdt(), "DS> Error Creating One or More Points !!!", True)
                    End If
                End If
            End If
            'Done
            objTrans.Commit()
        End Using
        'Regen
        DrawClear(ActEdt())
    End Sub

    ''' <summary>
    ''' Creates one point at the end pick's plan location. Its elevation is the begin elevation
    ''' raised by a user-entered percent slope over the horizontal distance between the two picks.
    ''' </summary>
    Public Sub OnSlope()
        'Collaborate With Editor
        SetCommandHelp(ActEdt(), "")
        'Collaborate With Database
        Dim objTrans As Transaction = ActDbs().TransactionManager.StartTransaction

        Using objTrans
            'Select The Begin Point
            Dim objPntBeg As Points.PickPoint = Points.SelectPoint("DS> Begin Point:", Nothing)
            If objPntBeg.ValPik Then
                'Select The End Point
                Dim objPntEnd As Points.PickPoint = Points.SelectPoint("DS> Ending Point:", objPntBeg.PntLoc)
                If objPntEnd.ValPik Then
                    'Draw (Helper)
                    DrawLine(ActEdt(), objPntBeg.PntLoc, objPntEnd.PntLoc, 4)
                    DrawArrow(ActEdt(), HalfWayTo(objPntBeg.PntLoc, objPntEnd.PntLoc), Azimuth(objPntBeg.PntLoc, objPntEnd.PntLoc), 7)
                    DrawDot(ActEdt(), objPntEnd.PntLoc, 5)
                    'Prompt The User With The Correct Question
                    Dim objPmp As New PromptDoubleOptions(vbCrLf & "DS> Percent Slope:")
                    ' A zero slope is refused by the prompt. Negative values are not disabled
                    ' here, so a falling grade can be entered.
                    objPmp.AllowZero = False
                    objPmp.DefaultValue = GenRegistry.RegGetValue("MapWorks", "AppGenSet", "PerSlp", 10.0)
                    Dim objRes As PromptDoubleResult = ActEdt().GetDouble(objPmp)
                    If objRes.Status = PromptStatus.OK Then
                        ' The slope is saved before the point is created, so it is remembered even
                        ' if Points.Add fails.
                        GenRegistry.RegPutValue("MapWorks", "AppGenSet", "PerSlp", objRes.Value)
                        'Create The New Point
                        Dim dblDst As Double = Distance(objPntBeg.PntLoc, objPntEnd.PntLoc, False)
                        Dim objPnt As New SurveyPoint
                        objPnt.Point = "<Auto>"
                        objPnt.Location = objPntEnd.PntLoc
                        ' The elevation is the begin Z plus the horizontal distance times
                        ' percent/100. With a begin Z of 100.00, picks 50 apart and 4 percent, the
                        ' result is 102.00. The end pick's own elevation is not used.
                        SetElevAbsolute(objPnt.Location, objPntBeg.PntLoc.Z + (dblDst * (objRes.Value / 100)))
                        ' The single point is wrapped in a list because Points.Add takes a list
                        ' and reports its created items by count.
                        Dim lstPnt As New List(Of SurveyPoint)(New SurveyPoint() {objPnt})
                        If Points.Add(lstPnt, True, "").Count < lstPnt.Count Then
                            EchoString(ActEdt(), "DS> Error Creating One or More Points !!!", True)
                        End If
                    End If
                End If
            End If
            'Done
            objTrans.Commit()
        End Using
        'Regen
        DrawClear(ActEdt())
    End Sub

    ''' <summary>
    ''' Changes the layer, rotation or scale of the block references behind the selected SurveyPoint
    ''' objects, all inside one transaction that is committed at the end.
    ''' </summary>
    Public Sub Properties()
        'Collaborate With Editor
        SetCommandHelp(ActEdt(), "")
        Dim lstPnt As List(Of SurveyPoint)
        'Select Points To Process
        Dim objTrans As Transaction = ActDbs().TransactionManager.StartTransaction
        Using objTrans
            EchoString(ActEdt(), "DS> Select Points to Process ...", True)
            lstPnt = Points.SelectPoints("")
            ' With an empty selection no prompt follows, and the command just commits and ends.
            If lstPnt.Count > 0 Then
                EchoString(ActEdt(), "DS> Total of " & "(" & lstPnt.Count.ToString & ")" & " Points Selected.", True)
                'Prompt To Get The Property
                Dim objPmp As New PromptKeywordOptions(vbCrLf & "DS> Property Option:")
                objPmp.Keywords.Add("Layer")
                objPmp.Keywords.Add("Rotation")
                objPmp.Keywords.Add("Scale")
                ' The last chosen option becomes the default keyword, and the new choice is stored
                ' as soon as it is accepted.
                objPmp.Keywords.Default = GenRegistry.RegGetValue("MapWorks", "PntEdtPrp", "PrpOpt", "Rotation")
                Dim objRes As PromptResult = ActEdt().GetKeywords(objPmp)
                If objRes.Status = PromptStatus.OK Then
                    GenRegistry.RegPutValue("MapWorks", "PntEdtPrp", "PrpOpt", objRes.StringResult)
                    Select Case objRes.StringResult
                        Case "Layer"
                            Dim objPm2 As New PromptStringOptions(vbCrLf & "DS> New Layer: ")
                            objPm2.DefaultValue = GenRegistry.RegGetValue("MapWorks", "PntEdtPrp", "LayNam", "Points")
                            Dim objRe2 As PromptResult = ActEdt().GetString(objPm2)
                            If objRe2.Status = PromptStatus.OK Then
                                GenRegistry.RegPutValue("MapWorks", "PntEdtPrp", "LayNam", objRe2.StringResult)
                                ' LayerAdd supplies the single layer ObjectId that is assigned to
                                ' every selected block.
                                Dim objLay As ObjectId = LayerAdd(ActDbs(), objRe2.StringResult, -1)
                                For Each objPnt As SurveyPoint In lstPnt
                                    ' Each point's ObjectId is opened for write as a
                                    ' BlockReference within the open transaction, so the change
                                    ' persists through the commit.
                                    Dim objBlk As BlockReference = objPnt.ObjectId.GetObject(OpenMode.ForWrite)
                                    objBlk.LayerId = objLay
                                Next
                            End If
                        Case "Rotation"
                            Dim objPm2 As New PromptKeywordOptions(vbCrLf & "DS> Rotation Method:")
                            objPm2.Keywords.Add("Absolute")
                            objPm2.Keywords.Add("Linework")
                            objPm2.Keywords.Add("Relative")
                            objPm2.Keywords.Add("Twisthorz")
                            objPm2.Keywords.Default = GenRegistry.RegGetValue("MapWorks", "PntEdtPrp", "RotOpt", "Absolute")
                            Dim objRe2 As PromptResult = ActEdt().GetKeywords(objPm2)
                            If objRe2.Status = PromptStatus.OK Then
                                GenRegistry.RegPutValue("MapWorks", "PntEdtPrp", "RotOpt", objRe2.StringResult)
                                Select Case objRe2.StringResult
                                    Case "Absolute"
                                        Dim objPm3 As New PromptDoubleOptions(vbCrLf & "DS> Rotation (Azimuth)")
                                        'Use These Values To Default The Prompt - Improve The Flow
                                        objPm3.DefaultValue = GenRegistry.RegGetValue("MapWorks", "PntEdtPrp", "RotAbs", 90.0)
                                        Dim objRe3 As PromptDoubleResult = ActEdt().GetDouble(objPm3)
                                        If objRe3.Status = PromptStatus.OK Then
                                            ' The entered azimuth is converted once. Each block is
                                            ' then rotated about its own insertion point by the
                                            ' difference, so its Rotation ends up equal to dblInc.
                                            ' For example, a Rotation of 0.5 and a dblInc of
                                            ' 1.5708 give a turn of 1.0708. Blocks already within
                                            ' 0.0001 of the target are left untouched.
                                            Dim dblInc As Double = GenMath.Azimuth2Math(objRe3.Value)
                                            GenRegistry.RegPutValue("MapWorks", "PntEdtPrp", "RotAbs", objRe3.Value)
                                            For Each objPnt As SurveyPoint In lstPnt
                                                Dim objBlk As BlockReference = objPnt.ObjectId.GetObject(OpenMode.ForWrite)
                                                If Not GenDouble.FuzzEqual(objBlk.Rotation, dblInc, 0.0001) Then
                                                    'Compute The Actual Rotation Over To Root 0.0 With Angle Of dblInc
                                                    Dim dblRot As Double = (dblInc - objBlk.Rotation)
                                                    objBlk.TransformBy(Matrix3d.Rotation(dblRot, New Vector3d(0, 0, 1), objBlk.Position))
                                                End If
                                            Next
                                        End If
                                    Case "Linework"
                                        'Select The Object To Process
                                        Dim objPm3 As New PromptEntityOptions(vbLf & "DS> Select Linear Object: ")
                                        objPm3.SetRejectMessage(vbLf & "DS> Selection Error !")
                                        Dim objRe3 As PromptEntityResult = ActEdt().GetEntity(objPm3)
                                        If objRe3.Status = PromptStatus.OK Then
                                            Dim objEnt As Entity = objRe3.ObjectId.GetObject(OpenMode.ForRead)
                                            Dim objCrv As Curve = TryCast(objEnt, Curve)
                                            For Each objPnt As SurveyPoint In lstPnt
                                                ' DirectionAtPoint looks for the curve's direction
                                                ' near each point with a tolerance of 0.01. A NaN
                                                ' result means no direction was found there, and
                                                ' that point is skipped.
                                                Dim dblDir As Double = DirectionAtPoint(objCrv, objPnt.Location, 0.01)
                                                If Not Double.IsNaN(dblDir) Then
                                                    'Compute The Actual Rotation To Align The Block Along The Line.
                                                    Dim objBlk As BlockReference = objPnt.ObjectId.GetObject(OpenMode.ForWrite)
                                                    ' As in Absolute, the rotation is the difference
                                                    ' from the current angle, so the block ends up
                                                    ' aligned with the converted curve direction
                                                    ' whatever its previous rotation was.
                                                    Dim dblRot As Double = GenMath.Azimuth2Math(dblDir) - objBlk.Rotation
                                                    objBlk.TransformBy(Matrix3d.Rotation(dblRot, New Vector3d(0, 0, 1), objBlk.Position))
                                                End If
                                            Next
                                        End If
                                    Case "Relative"
                                        Dim objPm3 As New PromptDoubleOptions(vbCrLf & "DS> Rotation Angle")
                                        ' Relative turns are added to each block's current
                                        ' rotation instead of replacing it, and a zero angle is
                                        ' refused.
                                        objPm3.AllowZero = False
                                        objPm3.DefaultValue = GenRegistry.RegGetValue("MapWorks", "PntEdtPrp", "RotRel", 90.0)
                                        Dim objRe3 As PromptDoubleResult = ActEdt().GetDouble(objPm3)
                                        If objRe3.Status = PromptStatus.OK Then
                                            'Save The Values For The Next Round
                                            GenRegistry.RegPutValue("MapWorks", "PntEdtPrp", "RotRel", objRe3.Value)
                                            For Each objPnt As SurveyPoint In lstPnt
                                                Dim objBlk As BlockReference = objPnt.ObjectId.GetObject(OpenMode.ForWrite)
                                                'Entity SUPPORTS CLOCKWISE ROTATION, SO REVERSE TO COUNTER CLOCKWISE
                                                Dim dblRad As Double = GenDouble.Inverted(GenMath.Deg2Rad(objRe3.Value))
                                                objBlk.TransformBy(Matrix3d.Rotation(dblRad, New Vector3d(0, 0, 1), objBlk.Position))
                                            Next
                                        End If
                                    Case "Twisthorz"
                                        'Rotate Points Back (Counter Clockwise) By The AutoCAD Twist Angle (VIEWTWIST Command)
                                        Dim dblTwt As Double = Application.GetSystemVariable("VIEWTWIST")
                                        For Each objPnt As SurveyPoint In lstPnt
                                            Dim objBlk As BlockReference = objPnt.ObjectId.GetObject(OpenMode.ForWrite)
                                            ' Rotating by minus the current rotation minus the
                                            ' twist leaves every block with a Rotation equal to
                                            ' the negative twist. For example, a twist of 0.3
                                            ' leaves all blocks at -0.3 regardless of their
                                            ' earlier angles.
                                            Dim dblRad As Double = -objBlk.Rotation - dblTwt
                                            objBlk.TransformBy(Matrix3d.Rotation(dblRad, New Vector3d(0, 0, 1), objBlk.Position))
                                        Next
                                End Select
                            End If
                        Case "Scale"
                            Dim objPm2 As New PromptDoubleOptions(vbCrLf & "DS> Scale Factor:")
                            ' The scale factor must be strictly positive, because both zero and
                            ' negative entries are refused.
                            objPm2.AllowZero = False
                            objPm2.AllowNegative = False
                            objPm2.DefaultValue = GenRegistry.RegGetValue("MapWorks", "PntEdtPrp", "SclFac", 0.5)
                            Dim objRe2 As PromptDoubleResult = ActEdt().GetDouble(objPm2)
                            If objRe2.Status = PromptStatus.OK Then
                                GenRegistry.RegPutValue("MapWorks", "PntEdtPrp", "SclFac", objRe2.Value)
                                Dim dblInc As Double = GenMath.Azimuth2Math(objRe2.Value)
                                For Each objPnt As SurveyPoint In lstPnt
                                    Dim objBlk As BlockReference = objPnt.ObjectId.GetObject(OpenMode.ForWrite)
                                    ' Scaling about each block's position multiplies its existing
                                    ' scale, so applying 0.5 twice leaves a block at a quarter of
                                    ' its original size.
                                    objBlk.TransformBy(Matrix3d.Scaling(objRe2.Value, objBlk.Position))
                                Next
                            End If
                    End Select
                End If
            End If
            'Done
            objTrans.Commit()
        End Using
    End Sub

End Module
