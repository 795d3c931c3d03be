' Turns selected AutoCAD text, and optionally nearby geometry, into survey points posted to the
' drawing, with the text supplying a point number, elevation or description. GeoSel_Click fills
' the shared TxtCol selection that Accept_Click later reads, and GeoSel_Click is what enables
' Accept. Accept_Click does all its work in one transaction. It either converts each text where it
' stands, or gathers candidate positions from nodes, short-line intersections or small shapes and
' matches each one to the nearest text boundary within the search distance. It then posts the
' points, optionally erases the sources or draws link lines, and commits. Form options persist in
' the registry from FormClosing to the next Load.
Imports DotNetSupp
''' <summary>
''' ObjKey names both the registry subkey for the saved options and the help topic. TxtCol holds the
''' ObjectIds of the last accepted selection and is replaced, not appended to, on each new
''' selection.
''' </summary>
Public Class PntConvText
#Region "Varibles"
    ''' <summary>
    ''' Pairs a text's string with the outline points from SupExtText.Boundary; distances to a text
    ''' are measured to these points, not to its insertion point.
    ''' </summary>
    Private Structure TextBounds
        Dim TxtStr As String
        Dim BndPts As List(Of Autodesk.AutoCAD.Geometry.Point3d)
    End Structure
    ''' <summary>
    ''' Candidate for the two-text mode: the closest in-range boundary point of one text and that
    ''' text's string.
    ''' </summary>
    Private Structure DoubleData
        Dim FndPnt As Autodesk.AutoCAD.Geometry.Point3d
        Dim FndStr As String
    End Structure
    ''' <summary>
    ''' A two-point segment, used both for short lines awaiting the intersection test and for the
    ''' link lines from each new point to its matched text.
    ''' </summary>
    Private Structure CheckVector
        Dim BegPnt As Autodesk.AutoCAD.Geometry.Point3d
        Dim EndPnt As Autodesk.AutoCAD.Geometry.Point3d
    End Structure
    ' String Varibles
    Private ObjKey As String = "PntCnvTxt"
    ' ObjectId Collections
    Private TxtCol As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
#End Region

#Region "Main Form Events"
    ''' <summary>
    ''' Writes every option back under ObjKey so the next MainForm_Load restores it; text boxes are
    ''' stored as their raw strings and check boxes as their states.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Save Form Settings
        GenRegistry.RegPutValue("MapWorks", ObjKey, "TxtDis", MaxDis.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "TxtLen", LinLen.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "TxtNum", TxtNum.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "TxtEl1", TxtEl1.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "TxtEl2", TxtEl2.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "TxtNoe", TxtNoe.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "TxtNon", TxtNon.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "TxtDes", TxtDes.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "OthNon", OthNon.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "OthNod", OthNod.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "OthLin", OthLin.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "OthCen", OthCen.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "TxtBet", TxtBet.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "TxtDel", TxtDel.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "TxtNot", TxtNot.Checked)
    End Sub
    ''' <summary>
    ''' Restores options saved at closing, falling back to the defaults given here (10.0 search
    ''' distance, 5.0 length, with TxtEl1, OthLin and TxtDel checked) when no value is stored. It
    ''' also applies the dark theme and prefixes the title when no debugger is attached.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Theme Settings
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        ' Window Title
        If Not Diagnostics.Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text
        ' Load Form Settings
        MaxDis.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "TxtDis", "10.0")
        LinLen.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "TxtLen", "5.0")
        TxtNum.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "TxtNum", False)
        TxtEl1.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "TxtEl1", True)
        TxtEl2.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "TxtEl2", False)
        TxtNoe.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "TxtNoe", False)
        TxtNon.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "TxtNon", False)
        TxtDes.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "TxtDes", False)
        OthNon.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "OthNon", False)
        OthNod.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "OthNod", False)
        OthLin.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "OthLin", True)
        OthCen.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "OthCen", False)
        TxtBet.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "TxtBet", False)
        TxtDel.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "TxtDel", True)
        TxtNot.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "TxtNot", False)
    End Sub
#End Region

#Region "Property Events"
    ''' <summary>
    ''' Runs the whole conversion inside one transaction; nothing is written until TR.Commit near
    ''' the end, and the form closes after the commit.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' Generate List of Objects
        Dim TxtBnd As New List(Of TextBounds)
        Dim AddLst As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
        Dim VecLst As New List(Of CheckVector)
        Dim PntCol As New List(Of SurveyPoint)
        ' Start Transaction
        Using TR As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' Grab Model Space for Writing
            Dim CurBtr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            ' OthNon mode: each selected text becomes one point at its own insertion point, with
            ' no search for geometry.
            If OthNon.Checked = True Then
                ' Convert Text to Points
                For Each DbIdX As Autodesk.AutoCAD.DatabaseServices.ObjectId In TxtCol
                    ' Define Varibles
                    Dim TxtStr As String = ""
                    Dim TxtPnt As New SurveyPoint
                    ' ObjectId.GetObject opens through the top transaction, which here is TR.
                    Dim TxtEnt As Autodesk.AutoCAD.DatabaseServices.Entity = DbIdX.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    ' Test for MText
                    Dim TxtIsm As Autodesk.AutoCAD.DatabaseServices.MText = TryCast(TxtEnt, Autodesk.AutoCAD.DatabaseServices.MText)
                    ' MText gives its Location and plain Text, and DBText gives its Position and
                    ' TextString. An entity that is neither leaves an empty string and a default
                    ' location.
                    If TxtIsm IsNot Nothing Then
                        TxtPnt.Location = TxtIsm.Location
                        TxtStr = TxtIsm.Text
                    End If
                    ' Test for DbText
                    Dim TxtIsd As Autodesk.AutoCAD.DatabaseServices.DBText = TryCast(TxtEnt, Autodesk.AutoCAD.DatabaseServices.DBText)
                    If TxtIsd IsNot Nothing Then
                        TxtPnt.Location = TxtIsd.Position
                        TxtStr = TxtIsd.TextString
                    End If
                    ' Set Point Point
                    If TxtNum.Checked = True Then
                        ' Only the number, first elevation and description options are read here,
                        ' in that priority; with any other choice the point keeps just the text's
                        ' location.
                        TxtPnt.Point = TxtStr
                    ElseIf TxtEl1.Checked = True Then
                        ' The text is passed through StripNonNumber before conversion to a double,
                        ' and the result is handed to SetElevAbsolute with the point's location.
                        SupExtPoint3d.SetElevAbsolute(TxtPnt.Location, GenStrings.ToDouble(GenStrings.StripNonNumber(TxtStr, True)))
                    ElseIf TxtDes.Checked = True Then
                        TxtPnt.RawDescription = TxtStr
                    End If
                    ' Fill Collection
                    PntCol.Add(TxtPnt)
                    ' Every converted text is queued for erase in case the delete option is set.
                    AddLst.Add(DbIdX)
                Next
            Else
                ' Declare Varibles
                Dim NonLst As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
                ' Build Text Boundaries
                For Each TxtIdX As Autodesk.AutoCAD.DatabaseServices.ObjectId In TxtCol

                    ' Define Varible
                    Dim BndPnt As List(Of Autodesk.AutoCAD.Geometry.Point3d) = Nothing
                    ' Get Database Object
                    Dim TxtEnt As Autodesk.AutoCAD.DatabaseServices.Entity = TR.GetObject(TxtIdX, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    ' Every selected id, text or not, is added to AddLst. Entities that are
                    ' neither MText nor DBText also go to NonLst and are later read as nodes,
                    ' lines or shapes, depending on the mode.
                    Dim TxtBou As New TextBounds
                    ' Test for MText, Add Bounds to Collection
                    Dim TxtIsm As Autodesk.AutoCAD.DatabaseServices.MText = TryCast(TxtEnt, Autodesk.AutoCAD.DatabaseServices.MText)
                    If TxtIsm IsNot Nothing Then
                        Dim TxtStr As String = TxtIsm.Text
                        ' MText line breaks become "|" so the TxtNoe option can later split the
                        ' first line from the last.
                        TxtStr = TxtStr.Replace(vbCrLf, "|")
                        TxtBou.BndPts = SupExtText.Boundary(TxtIsm)
                        TxtBou.TxtStr = TxtStr
                        TxtBnd.Add(TxtBou)
                    End If
                    ' Test for DBText, Add Bounds to Collection
                    Dim TxtIsd As Autodesk.AutoCAD.DatabaseServices.DBText = TryCast(TxtEnt, Autodesk.AutoCAD.DatabaseServices.DBText)
                    If TxtIsd IsNot Nothing Then
                        TxtBou.BndPts = SupExtText.Boundary(TxtIsd)
                        TxtBou.TxtStr = TxtIsd.TextString
                        TxtBnd.Add(TxtBou)
                    End If
                    ' Resolve Text Type
                    If TxtIsm Is Nothing AndAlso TxtIsd Is Nothing Then
                        ' Anything that is not text is kept apart as geometry for the chosen mode.
                        NonLst.Add(TxtIdX)
                    End If
                    ' Fill Collection
                    AddLst.Add(TxtIdX)
                Next
                ' Declare Varibles
                Dim CenLst As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
                ' Determine if Working with Nodes
                If OthNod.Checked = True Then
                    ' Node mode: circle and ellipse centres, block insertion points and point
                    ' positions become candidate locations. Other types add no candidate but are
                    ' still queued for erase.
                    For Each DbIdX As Autodesk.AutoCAD.DatabaseServices.ObjectId In NonLst
                        Dim CenEnt As Autodesk.AutoCAD.DatabaseServices.Entity = TR.GetObject(DbIdX, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                        Dim CenCir As Autodesk.AutoCAD.DatabaseServices.Circle = TryCast(CenEnt, Autodesk.AutoCAD.DatabaseServices.Circle)
                        Dim CenEll As Autodesk.AutoCAD.DatabaseServices.Ellipse = TryCast(CenEnt, Autodesk.AutoCAD.DatabaseServices.Ellipse)
                        Dim CenBlk As Autodesk.AutoCAD.DatabaseServices.BlockReference = TryCast(CenEnt, Autodesk.AutoCAD.DatabaseServices.BlockReference)
                        Dim CenPnt As Autodesk.AutoCAD.DatabaseServices.DBPoint = TryCast(CenEnt, Autodesk.AutoCAD.DatabaseServices.DBPoint)
                        If CenCir IsNot Nothing Then CenLst.Add(CenCir.Center)
                        If CenEll IsNot Nothing Then CenLst.Add(CenEll.Center)
                        If CenBlk IsNot Nothing Then CenLst.Add(CenBlk.Position)
                        If CenPnt IsNot Nothing Then CenLst.Add(CenPnt.Position)
                        ' Fill Collection
                        AddLst.Add(DbIdX)
                    Next

                ElseIf OthLin.Checked = True Then
                    '  Find All Lines within the Defined Limit Coming into an Intersect
                    Dim MaxDis As Double = LinLen.Text
                    ' Only lines whose 2D length is at most LinLen take part in the intersection
                    ' test. Longer lines are skipped but still queued in AddLst. The local MaxDis
                    ' here shadows the form's MaxDis text box and holds the LinLen value.
                    Dim CheckLst As New Dictionary(Of Autodesk.AutoCAD.DatabaseServices.ObjectId, CheckVector) ' Dictionary for Line Length Check
                    For Each LinIdX As Autodesk.AutoCAD.DatabaseServices.ObjectId In NonLst
                        ' Each NonLst entry is cast straight to Line, relying on the selection
                        ' filter having admitted only text and lines in this mode.
                        Dim LinEnt As Autodesk.AutoCAD.DatabaseServices.Line = TR.GetObject(LinIdX, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                        If SupExtLine.Length2D(LinEnt) <= MaxDis Then
                            Dim NewChk As New CheckVector
                            NewChk.BegPnt = LinEnt.StartPoint
                            NewChk.EndPnt = LinEnt.EndPoint
                            CheckLst.Add(LinIdX, NewChk)
                        End If
                        AddLst.Add(LinIdX)
                    Next
                    ' Compare Lines to Determine Intersect
                    For Each LinIdX As Autodesk.AutoCAD.DatabaseServices.ObjectId In NonLst
                        ' Every ordered pair of distinct short lines is tested, so each pair is
                        ' tried twice. The Contains check below keeps their shared intersection
                        ' from being added twice.
                        If CheckLst.ContainsKey(LinIdX) = True Then
                            Dim CheLin As CheckVector = CheckLst.Item(LinIdX)
                            For Each LinIdY As Autodesk.AutoCAD.DatabaseServices.ObjectId In NonLst
                                If LinIdX.Equals(LinIdY) = False Then
                                    Dim IntPnt As New Autodesk.AutoCAD.Geometry.Point3d
                                    If CheckLst.ContainsKey(LinIdY) = True Then
                                        Dim ChkLin As CheckVector = CheckLst.Item(LinIdY)
                                        ' A return of 1 from PntIntDirDir is taken as an
                                        ' intersection written to IntPnt.
                                        If SupExtMath.PntIntDirDir(CheLin.BegPnt, CheLin.EndPnt, ChkLin.BegPnt, ChkLin.EndPnt, IntPnt) = 1 Then
                                            ' If both lines are flat and at the same Z, the
                                            ' intersection gets that Z. For example, two lines
                                            ' both at Z 10 give a point at Z 10, while sloped or
                                            ' mismatched lines keep whatever Z PntIntDirDir
                                            ' returned.
                                            If CheLin.BegPnt.Z.Equals(CheLin.EndPnt.Z) = True AndAlso ChkLin.BegPnt.Z.Equals(ChkLin.EndPnt.Z) = True Then
                                                If CheLin.BegPnt.Z.Equals(ChkLin.BegPnt.Z) = True Then IntPnt = New Autodesk.AutoCAD.Geometry.Point3d(IntPnt.X, IntPnt.Y, CheLin.BegPnt.Z)
                                            End If
                                            If CenLst.Contains(IntPnt) = False Then CenLst.Add(IntPnt)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Next

                ElseIf OthCen.Checked = True Then
                    ' Find All Plines within a Max Height and Width
                    Dim MaxDim As Double = LinLen.Text
                    ' Shape mode: an object whose extents are no wider and no taller than LinLen
                    ' contributes its extents centre. With LinLen 5, a 3 by 4 outline qualifies
                    ' and a 3 by 6 one does not. These ids are not added to AddLst, so the delete
                    ' option leaves them in place.
                    For Each DbIdX As Autodesk.AutoCAD.DatabaseServices.ObjectId In NonLst
                        Dim DbEnt As Autodesk.AutoCAD.DatabaseServices.Entity = DbIdX.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                        Dim DbExt As Autodesk.AutoCAD.DatabaseServices.Extents3d = DbEnt.GeometricExtents
                        If SupExtExtents3d.Width(DbExt) <= MaxDim AndAlso SupExtExtents3d.Height(DbExt) <= MaxDim Then CenLst.Add(SupExtExtents3d.Center(DbExt))
                    Next
                End If
                ' Debug Objects
                If Diagnostics.Debugger.IsAttached = True Then
                    ' Under a debugger, each text boundary is drawn as a closed polyline in colour
                    ' 5 so the match areas can be seen. These are added in the same transaction
                    ' and are committed with the points.
                    For Each TxtBnX As TextBounds In TxtBnd
                        Dim LwPoly As Autodesk.AutoCAD.DatabaseServices.Polyline = SupExtPoint3d.ToPolyline(TxtBnX.BndPts)
                        LwPoly.ColorIndex = 5
                        LwPoly.Closed = True
                        CurBtr.AppendEntity(LwPoly)
                        TR.AddNewlyCreatedDBObject(LwPoly, True)
                    Next
                End If
                ' Find Points
                If CenLst.Count > 0 Then
                    ' Matching runs only when candidates were found; with none, this path posts no
                    ' points.
                    Dim MaxDst As Double = GenStrings.ToDouble(MaxDis.Text)
                    ' Write to Screen
                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating: ", CenLst.Count)
                    For Each CenPtX As Autodesk.AutoCAD.Geometry.Point3d In CenLst
                        ' Define Varibles
                        Dim FndNum As String = "<Auto>"
                        Dim FndDes As String = ""
                        Dim FndEle As String = ""
                        Dim BlnLst As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
                        ' TxtNon skips matching entirely, so every candidate becomes a point with
                        ' the defaults and its own Z.
                        If TxtNon.Checked = False Then
                            Dim FndStr As String = ""
                            Dim FndDbl As Double = Double.MaxValue
                            If TxtEl2.Checked = False Then
                                ' Single-text match: scans every boundary point of every text and
                                ' keeps the closest one within MaxDst. Because the test is <=, a
                                ' later text at the same distance replaces an earlier one.
                                Dim FndPnt As New Autodesk.AutoCAD.Geometry.Point3d
                                For Each TxtBnX As TextBounds In TxtBnd
                                    For Each BndPtX As Autodesk.AutoCAD.Geometry.Point3d In TxtBnX.BndPts
                                        Dim ChkDis As Double = SupExtMath.Distance(CenPtX, BndPtX, False)
                                        If ChkDis <= MaxDst AndAlso ChkDis <= FndDbl Then
                                            FndStr = TxtBnX.TxtStr
                                            FndPnt = BndPtX
                                            FndDbl = ChkDis
                                        End If
                                    Next
                                Next
                                ' Process Point
                                If FndStr.Length > 0 Then BlnLst.Add(FndPnt)
                            Else
                                ' Two-text mode: for each text, the closest boundary point within
                                ' MaxDst is found, and the texts are then ordered by that distance
                                ' in a sorted dictionary.
                                Dim DatCol As New SortedDictionary(Of Double, DoubleData)
                                For Each TxtBnX As TextBounds In TxtBnd
                                    Dim FndPnt As New Autodesk.AutoCAD.Geometry.Point3d
                                    For Each BndPtX As Autodesk.AutoCAD.Geometry.Point3d In TxtBnX.BndPts
                                        Dim ChkDis As Double = SupExtMath.Distance(CenPtX, BndPtX, False)
                                        If ChkDis <= MaxDst AndAlso ChkDis <= FndDbl Then
                                            FndPnt = BndPtX
                                            FndDbl = ChkDis
                                        End If
                                    Next
                                    ' IsValid on FndPnt decides whether this text had a boundary
                                    ' point within range.
                                    If SupExtPoint3d.IsValid(FndPnt) = True Then
                                        Dim NewDat As New DoubleData
                                        NewDat.FndPnt = FndPnt
                                        NewDat.FndStr = TxtBnX.TxtStr
                                        ' Equal distances would clash as keys, so a duplicate is
                                        ' nudged up by 1e-8. Only one nudge is tried: if that key
                                        ' is also taken, the loop body never runs and this text is
                                        ' not recorded.
                                        If DatCol.ContainsKey(FndDbl) = False Then
                                            DatCol.Add(FndDbl, NewDat)
                                        Else
                                            FndDbl += 0.00000001
                                            While DatCol.ContainsKey(FndDbl) = False
                                                DatCol.Add(FndDbl, NewDat)
                                                If DatCol.ContainsKey(FndDbl) = False Then FndDbl += 0.00000001
                                            End While
                                        End If
                                    End If
                                    ' Resets the running minimum so each text is measured on its
                                    ' own rather than against earlier texts.
                                    FndDbl = Double.MaxValue
                                Next
                                ' Process Point
                                If DatCol.Count >= 2 Then
                                    Dim KeyLst As New List(Of Double)(DatCol.Keys)
                                    Dim FndNam As DoubleData = DatCol(KeyLst.Item(0))
                                    Dim FndSec As DoubleData = DatCol(KeyLst.Item(1))
                                    ' The two nearest texts are joined with "." in left-to-right
                                    ' order, judged by the nearest one's X against the candidate's
                                    ' X. For example, a nearest "5" to the right of the point and
                                    ' a second-nearest "123" give "123.5".
                                    If FndNam.FndPnt.X < CenPtX.X Then
                                        FndStr = FndNam.FndStr & "." & FndSec.FndStr
                                    Else
                                        FndStr = FndSec.FndStr & "." & FndNam.FndStr
                                    End If
                                    ' Add Lines
                                    BlnLst.Add(FndNam.FndPnt)
                                    BlnLst.Add(FndSec.FndPnt)
                                End If
                            End If
                            ' Process Point
                            If FndStr.Length > 0 Then
                                ' The matched string goes to one field by option priority: number,
                                ' elevation (either mode), description, then TxtNoe. TxtNoe takes
                                ' the first "|"-separated part as the number and the last as the
                                ' elevation.
                                If TxtNum.Checked = True Then
                                    FndNum = FndStr
                                ElseIf TxtEl1.Checked = True Or TxtEl2.Checked = True Then
                                    FndEle = FndStr
                                ElseIf TxtDes.Checked = True Then
                                    FndDes = FndStr
                                ElseIf TxtNoe.Checked = True Then
                                    FndNum = GenStrings.SplitFirst(FndStr, "|")
                                    FndEle = GenStrings.SplitLast(FndStr, "|")
                                End If
                                ' With no "." present, the string goes through StripDouble and its
                                ' spaces become "."; with a "." already present, spaces are simply
                                ' removed, so "12. 5" becomes "12.5". The elevation is applied
                                ' only if the result passes IsNumeric; otherwise the point keeps
                                ' the candidate's Z.
                                If FndEle.Contains(" ") Then
                                    If Not FndEle.Contains(".") Then
                                        FndEle = GenStrings.StripDouble(FndEle)
                                        FndEle = FndEle.Replace(" ", ".")
                                    Else
                                        FndEle = FndEle.Replace(" ", "")
                                    End If
                                End If
                                ' Set Elevation
                                If IsNumeric(FndEle) = True Then SupExtPoint3d.SetElevAbsolute(CenPtX, CDbl(FndEle))
                            End If
                        End If
                        ' Generate Point
                        Dim NewPnt As New SurveyPoint
                        ' Each candidate yields exactly one point, whether it matched text or not.
                        NewPnt.Point = FndNum
                        NewPnt.Location = CenPtX
                        NewPnt.RawDescription = FndDes
                        PntCol.Add(NewPnt)
                        ' Generate Boundary Points
                        For Each BlnPtX As Autodesk.AutoCAD.Geometry.Point3d In BlnLst
                            ' One link segment per matched boundary point: none, one or two,
                            ' depending on the mode and the match.
                            Dim NewVec As CheckVector = Nothing
                            NewVec.BegPnt = CenPtX
                            NewVec.EndPnt = BlnPtX
                            VecLst.Add(NewVec)
                        Next
                        ' Update Progress
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                    Next
                    ' Stop Progress
                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                End If
            End If
            ' Add Points to List
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Posting (" & PntCol.Count & ") Points to Drawing ... ", False)
            GenSystem.DoEvents()
            ' All points are posted in a single call. The progress messages around it use DoEvents
            ' so the command line can refresh.
            Points.Add(PntCol, False, "")
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Posting (" & PntCol.Count & ") Points to Drawing ... Done.", True)
            GenSystem.DoEvents()
            ' Process Line Work
            If TxtDel.Checked = True Then
                ' Delete Objects
                SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, AddLst)
            ElseIf TxtBet.Checked = True Then
                ' Generate Lines
                For Each CheVec As CheckVector In VecLst
                    ' Runs only when TxtDel is off; with TxtDel on, AddLst is erased instead and
                    ' no link lines are drawn. Each line runs from a new point to a matched text
                    ' boundary point, in colour 1.
                    Using LinEnt As New Autodesk.AutoCAD.DatabaseServices.Line
                        LinEnt.SetDatabaseDefaults()
                        LinEnt.ColorIndex = 1
                        LinEnt.StartPoint = CheVec.BegPnt
                        LinEnt.EndPoint = CheVec.EndPnt
                        CurBtr.AppendEntity(LinEnt)
                        TR.AddNewlyCreatedDBObject(LinEnt, True)
                    End Using
                Next
            End If
            ' Commit Transaction
            Dim Strtme As Date = Now()
            ' The commit is timed, and the elapsed seconds are echoed to three decimals.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... ", False)
            GenSystem.DoEvents()
            TR.Commit()
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... " & Now.Subtract(Strtme).TotalSeconds.ToString("0.000 Seconds"), True)
            GenSystem.DoEvents()
        End Using
        ' Close Form
        Me.Close()
    End Sub
    ' Exit Form
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        ' Closing raises FormClosing, which saves the options; Accept_Click ends the same way.
        Me.Close()
    End Sub
    ' Select Distance
    Private Sub DisPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisPik.Click
        ' Hide Form
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        ' Set Distance
        Dim DisPro As New Autodesk.AutoCAD.EditorInput.PromptDistanceOptions(vbNewLine & "DS> Distance:")
        ' Only2d measures the picked distance in the XY plane. A cancelled prompt leaves MaxDis
        ' unchanged; a picked value is written rounded to two decimals, so 7.456 becomes "7.46".
        DisPro.Only2d = True
        Dim DisRes As Autodesk.AutoCAD.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(DisPro)
        If DisRes.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
        Else
            MaxDis.Text = Format(DisRes.Value, "0.00")
        End If
        ' Show Form
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub
    ' Select Geometry
    Private Sub GeoSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GeoSel.Click
        ' Hide Form
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        ' Define Entity String
        Dim StrEnt As String = "TEXT,MTEXT"
        ' TEXT and MTEXT are always selectable, and the mode adds node, line or shape types. The
        ' comma list goes into a DXF group 0 filter, which matches entity type names.
        If OthNod.Checked = True Then
            StrEnt = StrEnt & ",CIRCLE,ELLIPSE,INSERT,POINT"
        ElseIf OthLin.Checked = True Then
            StrEnt = StrEnt & ",LINE"
        ElseIf OthCen.Checked = True Then
            StrEnt = StrEnt & ",LWPOLYLINE,POLYLINE,MLINE"
        End If
        ' Create Filter
        Dim FilLst As New List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
        FilLst.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(0, StrEnt))
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select " & StrEnt & " to process...", True)
        ' Apply Filter
        Dim MapSel As Autodesk.AutoCAD.EditorInput.SelectionFilter = New Autodesk.AutoCAD.EditorInput.SelectionFilter(FilLst.ToArray)
        Dim ObjSet As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(MapSel)
        If ObjSet.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            ' Only an OK result replaces TxtCol and updates Accept; a cancelled selection keeps
            ' the previous one.
            TxtCol = New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)(ObjSet.Value.GetObjectIds)
            ' Set Accept Button
            Accept.Enabled = TxtCol.Count > 0
        End If
        ' Show Form
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub
    ''' <summary>
    ''' Same prompt as DisPik_Click, but the result goes to LinLen, the limit used for line length
    ''' and shape size.
    ''' </summary>
    Private Sub LenPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LenPik.Click
        ' Hide Form
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        ' Set Length
        Dim DisPro As New Autodesk.AutoCAD.EditorInput.PromptDistanceOptions(vbNewLine & "DS> Distance:")
        DisPro.Only2d = True
        Dim DisRes As Autodesk.AutoCAD.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(DisPro)
        If DisRes.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
        Else
            LinLen.Text = Format(DisRes.Value, "0.00")
        End If
        ' Show Form
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub
#End Region

#Region "Option Checked Changed"
    Private Sub OptionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OthNon.CheckedChanged, OthNod.CheckedChanged, OthLin.CheckedChanged
        ' OthNon checks TxtNot and disables TxtBet, since that mode produces no link segments.
        ' LinLen and LenPik are enabled only for the line and shape modes.
        If OthNon.Checked = True Then
            TxtNot.Checked = True
            TxtBet.Enabled = False
        Else
            TxtBet.Enabled = True
        End If
        If OthLin.Checked = True OrElse OthCen.Checked = True Then
            LinLen.Enabled = True
            LenPik.Enabled = True
        Else
            LinLen.Enabled = False
            LenPik.Enabled = False
        End If
    End Sub
#End Region

#Region "Help Events"
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' ObjKey doubles as the help topic key.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
#End Region

End Class
