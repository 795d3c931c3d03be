' Provides three editing commands for survey point blocks: renumbering, rotating to nearby
' geometry, and scaling coordinates about a base point. Each command prompts through the active
' editor and stores the user's last choices in the registry under its own section. Renumber reads
' every point's number before any change, so its Increment and Sequential modes can skip numbers
' that are already in use. It then writes each new number into the block attributes whose tags are
' listed in MapDefault.PntAttNam. Rotate and Scale act only on the points the user selects: Rotate
' sets each point's rotation through Points.SetRotation, while Scale moves the points' coordinates
' and then passes the whole list to Points.Update.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports TorneTix.SupExtDWG
Imports TorneTix.SupExtEditor

Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenDouble
Imports DotNetSupp.GenStrings

Partial Public Module PntCmdUtils

    '===============================================================================
    '= TASK:    PntRenumber
    '= PURPOSE: Renumbers a Point
    '= NOTES:   None
    '===============================================================================
    Public Sub Renumber()
        '--- Set Command & Task Help

        SetCommandHelp(ActEdt, "")

        '--- Start new Transaction

        Using loTrn As Transaction = ActDbs.TransactionManager.StartTransaction()

            '--- Get all points in drawing

            EchoString(ActEdt(), "DS> Collecting Points ... ", False)
            ' The order of this list decides the numbering in Database mode, because that mode
            ' numbers the points in the order they are returned here.
            Dim loAllPnts As List(Of SurveyPoint) = Points.GetAll
            EchoString(ActEdt(), "DS> Collecting Points ... Done.", True)

            '--- Create List of Point Numbers

            Dim loNums As New List(Of String)
            ' The number list is a snapshot taken before any change and is never updated during
            ' renumbering, so collision checks compare only against the old numbers. For example,
            ' Increment +1 on points 5 and 6 when 7 is free skips point 5, since 6 is still listed
            ' as taken, and moves point 6 to 7.
            For Each loPnt In loAllPnts
                loNums.Add(loPnt.Point)
            Next
            '--- Prompt for renumber option

            Dim loOpt As New PromptKeywordOptions(vbNewLine & "DS> Renumber Option ")

            loOpt.Keywords.Add("Database")
            loOpt.Keywords.Add("Increment")
            loOpt.Keywords.Add("Sequential")
            ' The default keyword comes from the last saved choice, or Database if none is saved;
            ' the new choice is saved only after the keyword prompt returns OK.
            loOpt.Keywords.Default = RegGetValue("MapWorks", "PntEdtRen", "DefOpt", "Database")

            Dim loResult As PromptResult = ActEdt.GetKeywords(loOpt)

            If loResult.Status = PromptStatus.OK Then

                '--- Save value

                RegPutValue("MapWorks", "PntEdtRen", "DefOpt", loResult.StringResult)

                '--- Get Points to Modify

                Dim loPnts As New List(Of SurveyPoint)

                ' Each case adds to loPnts only the points it actually renumbered. If a later
                ' prompt is cancelled, loPnts stays empty, nothing is written to the attributes,
                ' and the transaction still commits.
                Select Case loResult.StringResult
                    Case "Database"
                        Dim loIntOpt As New PromptIntegerOptions(vbNewLine & "DS> Starting Number: ")
                        Dim loIntRes As PromptIntegerResult

                        loIntOpt.AllowZero = False
                        loIntOpt.AllowNegative = False
                        loIntOpt.DefaultValue = 1
                        loIntOpt.UseDefaultValue = True

                        loIntRes = ActEdt.GetInteger(loIntOpt)

                        If loIntRes.Status = PromptStatus.OK Then
                            Dim liNum As Integer = loIntRes.Value

                            ' Every point in the drawing gets a distinct consecutive number, so
                            ' this mode makes no collision check: starting at 1 with three points
                            ' gives 1, 2, 3.
                            For Each loPnt In loAllPnts
                                loPnt.Point = liNum.ToString
                                loPnts.Add(loPnt)

                                liNum += 1
                            Next
                        End If

                    Case "Increment"
                        EchoString(ActEdt(), "DS> Select Points to Process ...", True)

                        Dim loIncPts As List(Of SurveyPoint) = Points.SelectPoints("")

                        If loIncPts.Count > 0 Then
                            Dim loIntOpt As New PromptIntegerOptions(vbNewLine & "DS> Amount to add (- to subtract): ")
                            Dim loIntRes As PromptIntegerResult

                            loIntOpt.AllowZero = False
                            loIntOpt.AllowNegative = True

                            loIntRes = ActEdt.GetInteger(loIntOpt)

                            If loIntRes.Status = PromptStatus.OK Then
                                Dim liInc As Integer = loIntRes.Value

                                If liInc <> 0 Then
                                    Dim lbDup As Boolean = False

                                    Dim liNum As Integer
                                    Dim lsNum As String

                                    For Each loPnt In loIncPts
                                        ' The stored number is converted to an integer and
                                        ' shifted, so "105" with -5 becomes "100". The new number
                                        ' is accepted only if "100" was not already in the
                                        ' original number list.
                                        liNum = loPnt.Point.ToInteger() + liInc
                                        lsNum = liNum.ToString

                                        If Not loNums.Contains(lsNum) Then
                                            loPnt.Point = lsNum
                                            loPnts.Add(loPnt)
                                        Else
                                            ' A skipped point keeps its old number, and a single
                                            ' message is echoed after the loop however many points
                                            ' were skipped.
                                            lbDup = True
                                        End If
                                    Next

                                    If lbDup Then
                                        EchoString(ActEdt(), "DS> Unable to renumber one or more points !!!", True)
                                    End If
                                End If
                            End If

                        End If

                    Case "Sequential"
                        EchoString(ActEdt(), "DS> Select Points to Process ...", True)

                        Dim loSeqPts As List(Of SurveyPoint) = Points.SelectPoints("")

                        If loSeqPts.Count > 0 Then
                            Dim loIntOpt As New PromptIntegerOptions(vbNewLine & "DS> Starting Number: ")
                            Dim loIntRes As PromptIntegerResult

                            loIntOpt.AllowZero = False
                            loIntOpt.AllowNegative = False
                            loIntOpt.DefaultValue = 1
                            loIntOpt.UseDefaultValue = True

                            loIntRes = ActEdt.GetInteger(loIntOpt)

                            If loIntRes.Status = PromptStatus.OK Then
                                Dim liNum As Integer = loIntRes.Value
                                Dim lbDup As Boolean = False
                                Dim lsNum As String

                                ' The candidate number advances even when it is rejected, so a
                                ' collision leaves a gap. Starting at 10 with 11 already used,
                                ' three points become 10, unchanged, and 12.
                                For Each loPnt In loSeqPts

                                    lsNum = liNum.ToString

                                    If Not loNums.Contains(lsNum) Then
                                        loPnt.Point = lsNum
                                        loPnts.Add(loPnt)
                                    Else
                                        lbDup = True
                                    End If
                                    liNum += 1
                                Next

                                If lbDup Then
                                    EchoString(ActEdt(), "DS> Unable to renumber one or more points !!!", True)
                                End If
                            End If
                        End If

                End Select

                '--- Update Points

                '--- Are there any to process

                If loPnts.Count > 0 Then

                    '--- Create list of Point Number Attributes

                    Dim loUpdNams As New List(Of String)(MapDefault.PntAttNam.Split(","c))

                    '--- Process all Points

                    Dim loBref As BlockReference
                    ' Attribute tags are uppercased before the lookup, but the list entries are
                    ' compared exactly as split on commas. Names in MapDefault.PntAttNam therefore
                    ' match only if they are uppercase and have no surrounding spaces.
                    Dim loAttRef As AttributeReference

                    For Each loPnt In loPnts

                        ' A point whose ObjectId is not valid is skipped here, although its Point
                        ' value was already changed in memory above.
                        If loPnt.ObjectId.IsValid Then
                            loBref = CType(loPnt.ObjectId.GetObject(OpenMode.ForWrite), BlockReference)

                            '--- Process all Attributes

                            For Each loAtt As ObjectId In loBref.AttributeCollection
                                loAttRef = CType(loAtt.GetObject(OpenMode.ForWrite), AttributeReference)

                                '--- Is there anything to update ?

                                If loUpdNams.Contains(loAttRef.Tag.ToUpper) Then
                                    ' Every matching attribute on the block receives the same new
                                    ' number, so a block that carries the number under several
                                    ' listed tags stays consistent.
                                    loAttRef.TextString = loPnt.Point
                                End If

                            Next

                        End If

                    Next

                End If

            End If


            '--- End Transactions

            loTrn.Commit()
        End Using
    End Sub
    '===============================================================================
    '= TASK:    PntRotate
    '= PURPOSE: Rotates a point
    '= NOTES:   None
    '===============================================================================
    Public Sub Rotate()
        '--- Set Command & Task Help

        SetCommandHelp(ActEdt, "")

        '--- Initialize

        Dim msSecNam As String = "PntEdtRot"

        '--- Start new Transaction

        Using loTrn As Transaction = ActDbs.TransactionManager.StartTransaction()

            '--- Select Points

            EchoString(ActEdt, "DS> Select Points ...", True)

            ' Unlike Scale, the selection here happens inside the transaction, which is committed
            ' even when the user cancels a later prompt.
            Dim loPnts As List(Of SurveyPoint) = Points.SelectPoints("")

            If loPnts.Count > 0 Then

                '--- Prompt for snap option

                Dim loKeyOpt As New PromptKeywordOptions(vbNewLine & "DS> Snap Rotate To Geometry:")

                loKeyOpt.Keywords.Add("Yes")
                loKeyOpt.Keywords.Add("No")
                loKeyOpt.AllowNone = True
                ' The snap choice is written back to the registry only after the angle prompt also
                ' succeeds, so cancelling the angle prompt keeps the previous default.
                loKeyOpt.Keywords.Default = RegGetValue("MapWorks", msSecNam, "SnpGeo", "No")

                Dim loKeyRes As PromptResult = ActEdt.GetKeywords(loKeyOpt)

                If loKeyRes.Status = PromptStatus.OK Then

                    '--- Prompt for rotation angle

                    Dim loDblOpt As New PromptDoubleOptions(vbNewLine & "DS> Relative Rotation Angle:")
                    Dim loDblRes As PromptDoubleResult

                    loDblOpt.DefaultValue = 0.0

                    loDblRes = ActEdt.GetDouble(loDblOpt)

                    If loDblRes.Status = PromptStatus.OK Then
                        RegPutValue("MapWorks", msSecNam, "SnpGeo", loKeyRes.StringResult)

                        Dim loEnt As Entity, lpEndPt As Point3d, lpNearPt As Point3d, liStrAng As Double

                        For Each loPnt In loPnts
                            loEnt = CType(loPnt.ObjectId.GetObject(OpenMode.ForWrite), Entity)

                            ' Only the Yes choice changes rotation. With No, each entity is still
                            ' opened for write but nothing is set, so the relative angle is not
                            ' applied.
                            If loKeyRes.StringResult = "Yes" Then

                                ' The nearest and endpoint object-snap modes are used in turn:
                                ' first the point's location snaps to the nearest geometry, then
                                ' that near point snaps to an endpoint of the same geometry.
                                lpNearPt = ActEdt.Snap("_NEA", loPnt.Location)
                                lpEndPt = ActEdt.Snap("_END", lpNearPt)
                                ' The direction from the near point to the endpoint is converted
                                ' to degrees so that the user's relative angle, entered in
                                ' degrees, can be added to it.
                                liStrAng = AngleMath(lpNearPt, lpEndPt).ToDegrees
                                ' The relative angle is added in degrees: geometry at 30 plus 90
                                ' sets the symbol to 120 degrees.
                                liStrAng = liStrAng + loDblRes.Value
                                ' SetRotation receives radians, so the summed degree value is
                                ' converted back before the call.
                                Points.SetRotation(loPnt, liStrAng.ToRadians)
                            End If


                        Next
                    End If

                End If

            End If


            '--- End Transaction

            loTrn.Commit()
        End Using
    End Sub

    '===============================================================================
    '= TASK:    PntScale
    '= PURPOSE: Scales a Point
    '= NOTES:   None
    '===============================================================================
    Public Sub Scale()
        '--- Set Command & Task Help

        SetCommandHelp(ActEdt, "")

        '--- Initialize

        Const msSecNam As String = "PntEdtScl"

        '--- Select Points

        Dim loPnts As List(Of SurveyPoint) = Points.SelectPoints("")

        '--- Are there any Points

        If loPnts.Count > 0 Then

            '--- Prompt for Base Point

            Dim loBasOpt As New PromptPointOptions(vbNewLine & "DS> Base Point:")
            ' The base point supplies the fixed centre of the scaling. Its X, Y and Z correspond
            ' to easting, northing and elevation in the loop below.
            Dim loBas As PromptPointResult

            loBasOpt.AllowArbitraryInput = True

            loBas = ActEdt.GetPoint(loBasOpt)
            If loBas.Status = PromptStatus.OK Then

                '--- Prompt for Scale Factor

                Dim loSclOpt As New PromptDoubleOptions(vbNewLine & "DS> Scale Factor:")
                Dim loSclRes As PromptDoubleResult
                Dim liSclFac As Double

                loSclOpt.AllowZero = False
                loSclOpt.AllowNegative = False
                ' The default comes from the last saved factor, falling back to the built-in value
                ' when none is stored. Zero and negative factors are refused by the prompt.
                loSclOpt.DefaultValue = RegGetValue("MapWorks", msSecNam, "SclFac", 3.2808)

                loSclRes = ActEdt.GetDouble(loSclOpt)

                '--- Got Scale Factor

                If loSclRes.Status = PromptStatus.OK Then

                    '--- Get Scale Elevations

                    Dim loKeyOpt As New PromptKeywordOptions(vbNewLine & "DS> Scale Elevations")
                    Dim loKeyRes As PromptResult, lsElvSng As String

                    loKeyOpt.Keywords.Add("Yes")
                    loKeyOpt.Keywords.Add("No")
                    loKeyOpt.Keywords.Default = RegGetValue("MapWorks", msSecNam, "SclElv", "No")

                    loKeyRes = ActEdt.GetKeywords(loKeyOpt)

                    If loKeyRes.Status = PromptStatus.OK Then

                        '--- Save off values

                        Dim lpBas As Point3d = loBas.Value
                        ' Both settings are saved before the transaction opens, so they persist
                        ' even if the updates later fail.
                        liSclFac = loSclRes.Value
                        lsElvSng = loKeyRes.StringResult

                        RegPutValue("MapWorks", msSecNam, "SclElv", lsElvSng)
                        RegPutValue("MapWorks", msSecNam, "SclFac", liSclFac)

                        '--- Start Transaction

                        Using loTrn As Transaction = ActDbs.TransactionManager.StartTransaction()

                            '--- Step thru Points

                            For Each loPnt In loPnts
                                '--- Adjust Northing
                                loPnt.Northing = lpBas.Y + (loPnt.Northing - lpBas.Y) * liSclFac

                                '--- Adjust Easting

                                loPnt.Easting = lpBas.X + (loPnt.Easting - lpBas.X) * liSclFac

                                '--- Adjust Elevation
                                If lsElvSng.ToUpper = "YES" Then
                                    ' Elevation is scaled about the base point's Z only when Yes
                                    ' was chosen. With base Z 0, factor 2 and elevation 5, the
                                    ' elevation becomes 10.
                                    loPnt.Elevation = lpBas.Z + (loPnt.Elevation - lpBas.Z) * liSclFac
                                End If

                            Next

                            '--- Update Points

                            Points.Update(loPnts)

                            '--- End Transaction

                            loTrn.Commit()
                        End Using

                    End If

                End If

            End If


        End If

    End Sub


End Module
