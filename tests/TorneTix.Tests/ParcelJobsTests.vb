Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix

''' <summary>The parcel jobs (Par*), each run as its command runs it behind the licence check.</summary>
Public Class ParcelJobsTests

    ' A 100 x 60 lot (or the outline given) with its name "LOT1" in MText inside; the handles of
    ' outline and text.
    Private Function Lot(Optional name As String = "LOT1", Optional xy As Double() = Nothing) As String()
        ' A fresh drawing each time, so the two handles returned are the only entities in it and
        ' any later entity count starts from them.
        NewDrawing()
        ' With no outline given, the flat list holds the corners (0,0), (100,0), (100,60) and
        ' (0,60). These give the 6000 area and 320 perimeter the tests assert.
        Dim Outline As String = CivPline(True, If(xy, {0, 0, 100, 0, 100, 60, 0, 60}))
        ' The label sits at (50,30), the middle of the default lot. It stays inside the bent
        ' outline used later too, since that outline only moves the right side out.
        Dim Label As String = CivAdd(New MText() With {.Location = New Point3d(50, 30, 0), .Contents = name, .TextHeight = 2})
        Return {Outline, Label}
    End Function

    ' The lot converted into a parcel as ParCnvObj converts it.
    Private Function Parcel(Optional xy As Double() = Nothing) As String()
        ' Only the outline is passed on, so the name stays at its default and every parcel made
        ' here is named "LOT1".
        Dim Hnd As String() = Lot(xy:=xy)
        ' Both handles go as one answer, outline first and label second, separated by a space.
        ' Behind feeds that answer to the Convert prompt through its input reader.
        Behind(Sub() CivJob("ParCmdUtils", "Convert"), Hnd(0) & " " & Hnd(1))
        ' The same handles are returned, so a test can pick the parcel again through its label,
        ' Hnd(1).
        Return Hnd
    End Function

    <Fact>
    Public Sub ParCnvObjMakesAParcelNamedByTheTextInside()
        Parcel()
        Dim Info As Parcels.ParcelInfo = CivTrans(Function() Parcels.GetData("LOT1"))
        ' Exactly one parcel exists, and its name comes from the MText inside the outline.
        Assert.Equal({"LOT1"}, CivTrans(Function() Parcels.List()))
        ' 100 x 60 gives the 6000 area, and 2 x (100 + 60) gives the 320 perimeter.
        CivNear(6000, Info.AreVal)
        CivNear(320, Info.PerVal)
    End Sub

    <Fact>
    Public Sub ParBrkAllBreaksPolylinesAtTheirCrossings()
        NewDrawing()
        ' A horizontal line and a vertical line, each 100 long, crossing at (50,0), the middle of
        ' each.
        CivPline(False, 0, 0, 100, 0)
        CivPline(False, 50, -50, 50, 50)
        ' "all" answers the selection prompt, so both lines are taken.
        Dim Out As String = Behind(Sub() CivJob("ParCmdUtils", "BreakAll"), "all")
        ' The one crossing splits each line in two, so the 2 lines become 4 pieces.
        Assert.Contains("Total of (4) Objects Remain", Out)
        ' A curve's length is its distance at the end parameter. All four pieces must measure 50,
        ' half of 100.
        Assert.Equal(4, CivEntities().OfType(Of Curve)().Count(Function(c) Math.Abs(c.GetDistanceAtParameter(c.EndParam) - 50) < 0.001))
    End Sub

    <Fact>
    Public Sub ParDrwSetDrawsTheSetbackEnvelope()
        Dim Hnd As String() = Parcel()
        ' Counted after the parcel exists, so Skip(Before) below leaves only what the setback job
        ' drew.
        Dim Before As Integer = CivEntities().Count
        ' Picked clockwise: front along the bottom, rear along the top; front 15, sides 5, rear 25.
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "ParSetBak", "FrtOfs", 15.0)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "ParSetBak", "SidOfs", 5.0)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "ParSetBak", "BakOfs", 25.0)
        ' The label handle picks the parcel. The four points name the front edge (100,0)-(0,0) and
        ' the rear edge (0,60)-(100,60), and "*cancel*" ends the prompting.
        Behind(Sub() CivJob("ParCmdUtils", "SetbackOffsets"), Hnd(1), "100,0", "0,0", "0,60", "100,60", "*cancel*")
        ' Only curves are kept from what was added, so text the job may draw is left out of the
        ' sum.
        Dim Added As List(Of Curve) = CivEntities().Skip(Before).OfType(Of Curve)().ToList()
        ' The envelope is 90 wide and 20 deep.
        CivNear(220, Added.Sum(Function(c) c.GetDistanceAtParameter(c.EndParam)))
        ' The right side bent out at y = 25, between the front and rear lines: the corners lie on
        ' its offset only to rounding, and its piece, bend and all, is still kept.
        Hnd = Parcel({0, 0, 100, 0, 104, 25, 100, 60, 0, 60})
        ' Recounted after the second parcel, so only the second envelope is examined.
        Before = CivEntities().Count
        Behind(Sub() CivJob("ParCmdUtils", "SetbackOffsets"), Hnd(1), "100,0", "0,0", "0,60", "100,60", "*cancel*")
        ' The one polyline added has five vertices: the four envelope corners plus the bend at y =
        ' 25, which lies between the front offset at 15 and the rear offset at 35.
        Assert.Equal(5, CivEntities().Skip(Before).OfType(Of Polyline)().Single().NumberOfVertices)
    End Sub

    <Fact>
    Public Sub ParSumRepTablesTheParcelsAreaAndPerimeter()
        Parcel()
        ' ParSumReport is shown as its command shows it, and the TbrTbl button on its TopBar is
        ' pressed. "0,-20", a point below the lot, is the one command-line answer.
        CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New ParSumReport),
                   Sub(f) CivPress(f, "TopBar", "TbrTbl"), "0,-20")
        ' Single fails unless the job added exactly one table.
        Dim Tbl As Table = CivEntities().OfType(Of Table)().Single()
        Dim Cells As New List(Of String)
        ' Every cell is gathered row by row, so the asserts do not depend on the table's layout.
        For R As Integer = 0 To Tbl.Rows.Count - 1
            For C As Integer = 0 To Tbl.Columns.Count - 1
                Cells.Add(Tbl.Cells(R, C).TextString)
            Next
        Next
        Assert.Contains("LOT1", Cells)
        ' Commas are stripped, so a value printed with a thousands separator, such as 6,000.00,
        ' still starts with 6000.
        Assert.Contains(Cells, Function(c) c.Replace(",", "").StartsWith("6000"))
    End Sub

    <Fact>
    Public Sub ParDetRepWritesTheParcelReportAsText()
        Parcel()
        ' The dialog reports the first parcel when shown; the report goes to the drawing.
        CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New ParDetReport),
                   Sub(f) CivPress(f, "TopBar", "TbrMtx"), "0,-20")
        ' The lot's own label is MText too, so Last is taken to reach the report added after it.
        Dim Txt As String = CivEntities().OfType(Of MText)().Last().Contents
        Assert.Contains("LOT1", Txt)
        ' 320 is the perimeter of the 100 x 60 lot.
        Assert.Contains("320", Txt)
    End Sub

    ' The parcel written to a shapefile by the ParShpWrt dialog, with its extended field ticked
    ' when it has one; the file.
    Private Function ShapeOut(Optional extended As Dictionary(Of String, String) = Nothing) As String
        Parcel()
        ' CivTrans takes a function, hence the Return 0. The extended data is set before the
        ' dialog opens and lists the parcel's fields.
        If extended IsNot Nothing Then CivTrans(Function()
                                                    Parcels.SetExtended("LOT1", extended)
                                                    Return 0
                                                End Function)
        Dim Fil As String = Path.Combine(CivFolder(), "lots.shp")
        ' The three files that make up a shapefile are removed first, so the reads below see only
        ' what this dialog wrote. File.Delete does nothing when a file is missing.
        For Each Ext As String In {".shp", ".shx", ".dbf"}
            File.Delete(Path.ChangeExtension(Fil, Ext))
        Next
        CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New ParShapeWrite),
                   Sub(f)
                       ' When CivAnswerFile handles the form as the file prompt, nothing else is
                       ' done to it. The rest works the ParShapeWrite dialog itself.
                       If CivAnswerFile(f, Fil) Then Return
                       Dim Grd As DataGridView = Find(Of DataGridView)(f, "FldGrd")
                       ' The extended field is ticked in the grid's last row. Without extended
                       ' data, nothing is ticked.
                       If extended IsNot Nothing Then Grd("FldInc", Grd.RowCount - 1).Value = True
                       Find(Of Button)(f, "ShpSel").PerformClick()
                       Find(Of Button)(f, "Accept").PerformClick()
                   End Sub)
        Return Fil
    End Function

    <Fact>
    Public Sub ParShpWrtWritesTheParcelsAsPolygons()
        Dim Fil As String = ShapeOut()
        Using Shp As New ShapeFile
            Shp.Open(Fil)
            ' Count is unsigned, hence 1UI.
            Assert.Equal(1UI, Shp.Count)
            Dim Row As Dictionary(Of String, String) = Shp.ReadData(0)
            ' The field name is matched in any case and the value is trimmed, since dBase pads
            ' text fields with spaces.
            Assert.Equal("LOT1", Row.First(Function(kv) kv.Key.ToUpper() = "PARCEL").Value.Trim())
            ' Four corners give five points, because a shapefile polygon ring repeats its first
            ' point at its end.
            Assert.Equal(5, Shp.ReadPoints(0)(0).Count)
        End Using
    End Sub

    <Fact>
    Public Sub ParShpWrtWritesAnExtendedFieldUnderItsShortenedName()
        ' A key longer than a dBase field name is cut to ten characters for its field.
        Dim Fil As String = ShapeOut(New Dictionary(Of String, String) From {{"SURVEYORNAME", "SMITH"}})
        Using Shp As New ShapeFile
            Shp.Open(Fil)
            Dim Row As Dictionary(Of String, String) = Shp.ReadData(0)
            Assert.Equal("LOT1", Row.First(Function(kv) kv.Key.ToUpper() = "PARCEL").Value.Trim())
            ' The field is found as a name that the full key ends with, so a name made of the
            ' key's last characters is matched.
            Assert.Equal("SMITH", Row.First(Function(kv) "SURVEYORNAME".EndsWith(kv.Key.ToUpper())).Value.Trim())
        End Using
    End Sub

    <Fact>
    Public Sub ParShpRedMakesParcelsFromAShapefile()
        Dim Fil As String = ShapeOut()
        ' A new drawing, so the parcel can come only from the file just written.
        NewDrawing()
        CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New ParShapeRead),
                   Sub(f)
                       If CivAnswerFile(f, Fil) Then Return
                       Find(Of Button)(f, "ShpSel").PerformClick()
                       ' The name list is set to its "PARCEL" entry, matched in any case, so the
                       ' parcels are named from that field.
                       Find(Of ComboBox)(f, "NamLst").Text = Find(Of ComboBox)(f, "NamLst").Items.Cast(Of String)().First(Function(n) n.ToUpper() = "PARCEL")
                       Find(Of Button)(f, "Accept").PerformClick()
                   End Sub)
        Assert.Equal({"LOT1"}, CivTrans(Function() Parcels.List()))
        ' The 6000 area survives the write and the read.
        CivNear(6000, CivTrans(Function() Parcels.GetData("LOT1")).AreVal)
    End Sub

    <Fact>
    Public Sub ParManDiaRenamesAParcel()
        Parcel()
        CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New ParManager),
                   Sub(f)
                       ' The same drive works both forms: first the manager, then the input box
                       ' its rename button opens.
                       If TypeOf f Is ParManager Then
                           ' The first row is selected, so ParRen acts on LOT1.
                           Find(Of DataGridView)(f, "ParGrd").Rows(0).Selected = True
                           Find(Of Button)(f, "ParRen").PerformClick()
                       Else
                           ' The name asked for in the input box.
                           Dim Box As TextBox = AllControls(f).OfType(Of TextBox)().First()
                           Box.Text = "LOT9"
                           ' Pressing the box's accept button hands back the typed name.
                           CType(f.AcceptButton, Button).PerformClick()
                       End If
                   End Sub)
        ' One parcel remains, under the new name, with the same 6000 area.
        Assert.Equal({"LOT9"}, CivTrans(Function() Parcels.List()))
        CivNear(6000, CivTrans(Function() Parcels.GetData("LOT9")).AreVal)
    End Sub

    Private Shared Function AllControls(c As Control) As IEnumerable(Of Control)
        ' Each control is followed by all of its descendants, depth first, so a text box inside a
        ' container is found too.
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    <Fact>
    Public Sub ParDedInpDrawsTheTraverseAndReportsItsClosure()
        NewDrawing()
        ' With azimuths off, bearings are read in the quadrant form shown below.
        MapDefault.GenUseAzi = False
        ' Bearings as QDD.MMSS: east 100, north 60, west 100, south 60.
        Dim Out As String = Behind(Sub() CivJob("ParCmdUtils", "DeedEntry"), "LOT7", "0,0", "190.0000", "100", "100.0000", "60", "490.0000", "100", "300.0000", "60", "End")
        ' The four legs return to (0,0), so the closure distance is 0. The total is 100 + 60 + 100
        ' + 60 = 320.
        Assert.Contains("CloDis: 0.0000", Out)
        Assert.Contains("TotDis: 320.0000", Out)
        Dim Lines As List(Of Line) = CivEntities().OfType(Of Line)().ToList()
        Assert.Equal(4, Lines.Count)
        ' The second leg, north 60 from (100,0), ends at (100,60).
        CivNear(100, Lines(1).EndPoint.X) : CivNear(60, Lines(1).EndPoint.Y)
        ' The entry is kept as a script beside the drawing, to be run again.
        Dim Scr As String = CStr(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("DWGPREFIX")) & "LOT7.scr"
        ' The script starts with the command name and then the answers in the order they were
        ' typed.
        Assert.Equal({"ParDedInp", "LOT7", "0,0", "190.0000", "100"}, File.ReadAllLines(Scr).Take(5))
        ' The script is removed so it does not stay beside the drawing.
        File.Delete(Scr)
    End Sub

    <Fact>
    Public Sub ParDedInpCountsACurveOnceAndUndoTakesTheLastSegmentAway()
        NewDrawing()
        MapDefault.GenUseAzi = False
        ' East 100, a left curve of delta 90 and tangent 50 (radius 50), north 30 undone.
        Dim Out As String = Behind(Sub() CivJob("ParCmdUtils", "DeedEntry"), "LOT8", "0,0", "190.0000", "100", "Curve", "Left", "DT", "90", "50", "100.0000", "30", "Undo", "End")
        ' Tangent 50 with delta 90 gives radius 50 / tan 45 = 50 and arc length 50 x pi / 2 =
        ' 78.5398. Adding the first leg gives 100 + 78.5398 = 178.5398, with the undone north 30
        ' not counted.
        Assert.Contains("TotDis: 178.5398", Out)
        ' Undo took the last line away, leaving only the east leg.
        Assert.Single(CivEntities().OfType(Of Line)())
        CivNear(50, CivEntities().OfType(Of Arc)().Single().Radius)
        File.Delete(CStr(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("DWGPREFIX")) & "LOT8.scr")
    End Sub

    <Fact>
    Public Sub ParDedInpTurnTakesTheOneLetterLeftCodeAsItTakesTheRight()
        ' "R" and "L" are each read as their turn.
        Assert.Equal({ExtCircularArc.TurnDirection.Right, ExtCircularArc.TurnDirection.Left}, {ExtCircularArc.TurnFromString("R"), ExtCircularArc.TurnFromString("L")})
    End Sub

End Class

''' <summary>The rules the parcel jobs rest on: area and perimeter with arcs, outlines built from pieces.</summary>
Public Class ParcelRulesTests

    <Fact>
    Public Sub AParcelWithAnArcSideCountsTheArcInAreaAndPerimeter()
        NewDrawing()
        ' 100 x 60 with the top side bulged out into a half circle of radius 50.
        Dim Pl As New Polyline()
        ' The vertex order runs counterclockwise round the 100 x 60 rectangle.
        Pl.AddVertexAt(0, New Point2d(0, 0), 0, 0, 0)
        Pl.AddVertexAt(1, New Point2d(100, 0), 0, 0, 0)
        ' Bulge 1 on the segment from (100,60) to (0,60) makes it a half circle of radius 50 about
        ' (50,60). It bulges up, away from the rectangle.
        Pl.AddVertexAt(2, New Point2d(100, 60), 1, 0, 0)
        Pl.AddVertexAt(3, New Point2d(0, 60), 0, 0, 0)
        Pl.Closed = True
        Dim Hnd As String = CivAdd(Pl)
        ' The closed polyline is made a parcel named "ARC" by its object id.
        CivTrans(Function() Parcels.AddPolyline("ARC", CivByHandle(Hnd).ObjectId))
        Dim Info As Parcels.ParcelInfo = CivTrans(Function() Parcels.GetData("ARC"))
        ' The area is 6000 plus the half disc pi x 50 x 50 / 2. The perimeter is the three
        ' straight sides, 220, plus the half circle pi x 50.
        CivNear(6000 + Math.PI * 50 * 50 / 2, Info.AreVal)
        CivNear(220 + Math.PI * 50, Info.PerVal)
    End Sub

    <Fact>
    Public Sub AParcelOfLinesAndArcsIsJoinedIntoOneOutline()
        NewDrawing()
        ' The four pieces meet end to end. The arc runs counterclockwise from (100,60) to (0,60)
        ' about (50,60), the same half circle as the bulge above.
        Dim Ids As New List(Of String) From {
            CivAdd(New Line(New Point3d(0, 0, 0), New Point3d(100, 0, 0))),
            CivAdd(New Line(New Point3d(100, 0, 0), New Point3d(100, 60, 0))),
            CivAdd(New Arc(New Point3d(50, 60, 0), 50, 0, Math.PI)),
            CivAdd(New Line(New Point3d(0, 60, 0), New Point3d(0, 0, 0)))}
        CivTrans(Function()
                     ' The parcel is created by name first and then given its pieces one at a
                     ' time.
                     Parcels.AddByName("PIECES")
                     For Each Hnd As String In Ids
                         Parcels.ObjectAdd("PIECES", CivByHandle(Hnd).ObjectId)
                     Next
                     Return 0
                 End Function)
        Dim Info As Parcels.ParcelInfo = CivTrans(Function() Parcels.GetData("PIECES"))
        ' The loose pieces are joined into one valid outline, with the same totals as the
        ' polyline.
        Assert.True(Info.ValPar)
        CivNear(6000 + Math.PI * 50 * 50 / 2, Info.AreVal)
        CivNear(220 + Math.PI * 50, Info.PerVal)
    End Sub

End Class
