Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix

''' <summary>The entity-data jobs (EntDat*), each run as its command runs it behind the licence check.</summary>
Public Class EntityDataJobsTests

    ''' <summary>
    ''' Runs each entity-data command on polylines that carry key/value data and reads the results
    ''' back. WithData builds a polyline, writes a "K=V;K=V" string as a dictionary under the shared
    ''' Key table, and returns the handle that later stands in as a prompt answer. DataOf reads the
    ''' same table and flattens it back into that string, so every data check is a single string
    ''' comparison. Each test opens with NewDrawing, so no entities or data carry over between
    ''' tests. Key is worked out once from EntityData.DataTableKey, so writer and reader always use
    ''' the same table.
    ''' </summary>
    Private Shared ReadOnly Key As String = EntityData.DataTableKey("DSMW_XDATA")

    ' A polyline with its data written through EntityData; its handle.
    Private Function WithData(data As String, ParamArray xy As Double()) As String
        ' The data string is split on ';' into pairs and each pair on '='. A key or value must not
        ' contain either sign, a pair with no '=' throws, and a repeated key throws in
        ' Dictionary.Add.
        Dim Hnd As String = CivPline(False, xy)
        Dim Dic As New Dictionary(Of String, String)
        For Each Pair As String In data.Split(";"c)
            Dic.Add(Pair.Split("="c)(0), Pair.Split("="c)(1))
        Next
        ' The data is attached only after the polyline exists, because SetDataDict needs the
        ' ObjectId that the committed entity has.
        CivTrans(Function() EntityData.SetDataDict(CivByHandle(Hnd).ObjectId, Key, Dic))
        Return Hnd
    End Function

    Private Function DataOf(ent As Entity) As String
        ' Pairs are joined in the order the dictionary gives them, so the expected strings list
        ' fields in the order WithData wrote them. An object with no fields gives "".
        Dim Dic As Dictionary(Of String, String) = CivTrans(Function() EntityData.GetDataDict(ent.ObjectId, Key))
        Return String.Join(";", Dic.Select(Function(kv) kv.Key & "=" & kv.Value))
    End Function

    <Fact>
    Public Sub EntDatBrkSplitsACurveAndKeepsItsData()
        NewDrawing()
        Dim Src As String = WithData("TYPE=EP", 0, 0, 100, 0)
        Behind(Sub() EntDataCmds.Break(), Src, "30,0", "60,0")
        Dim Pieces As List(Of Entity) = CivEntities()
        ' The source handle has to be gone: Break replaces the curve with new pieces instead of
        ' shortening it.
        Assert.DoesNotContain(Src, Pieces.Select(Function(e) e.Handle.ToString()))
        ' The lengths are compared in model-space order, which follows the course from 0 to 100.
        Assert.Equal({30.0, 30.0, 40.0}, Pieces.Cast(Of Curve)().Select(Function(c) Math.Round(c.GetDistanceAtParameter(c.EndParam), 6)))
        Assert.All(Pieces, Sub(e) Assert.Equal("TYPE=EP", DataOf(e)))
    End Sub

    <Fact>
    Public Sub EntDatCpyCopiesDataToTheTargets()
        NewDrawing()
        Dim Src As String = WithData("TYPE=EP;WIDTH=12", 0, 0, 100, 0)
        Dim Tgt As String = CivPline(False, 0, 10, 100, 10)
        Behind(Sub() EntDataCmds.Copy(), Src, Tgt)
        Assert.Equal("TYPE=EP;WIDTH=12", DataOf(CivByHandle(Tgt)))
    End Sub

    <Fact>
    Public Sub EntDatDelBlanksOrRemovesTheFields()
        NewDrawing()
        Dim Keep As String = WithData("TYPE=EP", 0, 0, 100, 0)
        Dim Gone As String = WithData("TYPE=CL", 0, 10, 100, 10)
        ' Answering "No" blanks each value but keeps its field, as "TYPE=". Answering "Yes" drops
        ' the field, so DataOf returns "".
        Assert.Contains("modified on 1 objects", Behind(Sub() EntDataCmds.Delete(), Keep, "No"))
        Behind(Sub() EntDataCmds.Delete(), Gone, "Yes")
        Assert.Equal("TYPE=", DataOf(CivByHandle(Keep)))
        Assert.Equal("", DataOf(CivByHandle(Gone)))
    End Sub

    <Fact>
    Public Sub EntDatElvRaisesObjectsToTheChosenField()
        NewDrawing()
        Dim Hnd As String = WithData("ELEV=105.5;TYPE=EP", 0, 0, 100, 0)
        ' The answer "1" picks the first listed field, ELEV. Its value 105.5 becomes the
        ' polyline's elevation.
        Dim Out As String = Behind(Sub() EntDataCmds.Elevate(), Hnd, "1")
        Assert.Contains("Total of (1) Objects Elevated", Out)
        CivNear(105.5, CType(CivByHandle(Hnd), Polyline).Elevation)
    End Sub

    <Fact>
    Public Sub EntDatElvLeavesTheObjectsWhenTheFieldChoiceIsCancelled()
        NewDrawing()
        Dim Hnd As String = WithData("ELEV=105.5;TYPE=EP", 0, 0, 100, 0)
        ' A cancelled field choice must leave the elevation at its starting 0.
        Behind(Sub() EntDataCmds.Elevate(), Hnd, "*cancel*")
        CivNear(0, CType(CivByHandle(Hnd), Polyline).Elevation)
    End Sub

    <Fact>
    Public Sub EntDatElvEndsQuietlyInADrawingWithoutData()
        NewDrawing()
        Dim Hnd As String = CivPline(False, 0, 0, 100, 0)
        ' The polyline has no data, so the job stops before reporting any elevation.
        Assert.DoesNotContain("Elevated", Behind(Sub() EntDataCmds.Elevate(), Hnd))
    End Sub

    <Fact>
    Public Sub EntDatExpExplodesAndKeepsTheDataOnEachPiece()
        NewDrawing()
        ' Exploding the two-segment polyline (0,0)-(100,0)-(100,50) should give two lines, and
        ' each line copies the source data.
        Dim Src As String = WithData("TYPE=EP", 0, 0, 100, 0, 100, 50)
        Behind(Sub() EntDataCmds.Explode(), Src)
        Dim Pieces As List(Of Entity) = CivEntities()
        Assert.Equal(2, Pieces.OfType(Of Line)().Count())
        Assert.All(Pieces, Sub(e) Assert.Equal("TYPE=EP", DataOf(e)))
    End Sub

    <Fact>
    Public Sub EntDatFndSelectsObjectsWhoseFieldHoldsTheValue()
        NewDrawing()
        Dim Hit As String = WithData("TYPE=Edge of Pavement", 0, 0, 100, 0)
        WithData("TYPE=Centerline", 0, 10, 100, 10)
        ' The lowercase "pavement" finds "Edge of Pavement" but not "Centerline", so the test
        ' relies on a partial, case-insensitive match.
        Dim Out As String = Behind(Sub() EntDataCmds.FindValue(), "all", "TYPE", "pavement")
        Assert.Contains("Total of (1) Figures Selected", Out)
        ' The result is read from the implied selection that the job leaves behind.
        Assert.Equal({Hit}, SupExtEditor.ActEdt.SelectImplied().Value.GetObjectIds().Select(Function(i) i.Handle.ToString()))
    End Sub

    <Fact>
    Public Sub EntDatLabLabelsObjectsFromTheirFields()
        NewDrawing()
        Dim Hnd As String = WithData("TYPE=EP;WIDTH=12", 0, 0, 100, 0)
        Dim Help As String = ""
        CivDialogs(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New EntDataLabel),
                   Sub(f)
                       ' Each bracketed field name in the template is replaced by that field's
                       ' value: "[TYPE] w=[WIDTH]" becomes "EP w=12".
                       Find(Of TextBox)(f, "DatTpl").Text = "[TYPE] w=[WIDTH]"
                       Help = Capture(Sub() CivPress(f, "LabBar", "ShoHlp"))
                       CivPress(f, "LabBar", "Accept")
                   End Sub, Hnd)
        Assert.Contains("Help [EntDatLab]", Help)
        Dim Lab As MText = CivEntities().OfType(Of MText)().Single()
        Assert.Equal("EP w=12", Lab.Contents)
        ' X = 50 is the midpoint of the line from 0 to 100.
        CivNear(50, Lab.Location.X)
        ' The label's xdata holds its application name and then the handle of the source object.
        Assert.Equal({"DSGM_OBJDATLAB", Hnd}, CivXdata(Lab, "DSGM_OBJDATLAB"))
    End Sub

    <Fact>
    Public Sub EntDatLitCountsObjectsWithAndWithoutData()
        NewDrawing()
        WithData("TYPE=EP", 0, 0, 100, 0)
        CivPline(False, 0, 10, 100, 10)
        ' Of the two polylines only one has data, so "Present" and "Absent" should each count
        ' exactly one.
        Assert.Contains("DS> 1 Qualifying Objects Found.", Behind(Sub() EntDataCmds.Highlight(), "Present", "all"))
        Assert.Contains("DS> 1 Qualifying Objects Found.", Behind(Sub() EntDataCmds.Highlight(), "Absent", "all"))
    End Sub


    ' The EntDatPrp dialog run on the object with one grid row (field, property), either way.
    Private Sub Exchange(hnd As String, field As String, prop As String, toProps As Boolean)
        ' toProps True checks "DatPrp", which copies the field into the property. False checks
        ' "PrpDat", which copies the property back into the field.
        PtDialog(New EntDataProp,
                 Sub(f)
                     PtPart(Of ToolStripButton)(f, "SelObj").PerformClick()
                     Find(Of DataGridView)(f, "WrkGrd").Rows.Add(field, prop)
                     Find(Of RadioButton)(f, If(toProps, "DatPrp", "PrpDat")).Checked = True
                     Find(Of Button)(f, "Accept").PerformClick()
                 End Sub, {hnd})
    End Sub

    <Fact>
    Public Sub EntDatPrpCopiesFieldsToPropertiesAndPropertiesToFields()
        NewDrawing()
        ' The line from (0,0) to (30,40) has a plan length of 50, which replaces the starting
        ' LEN=0.
        Dim Hnd As String = WithData("LAY=ROADS;LEN=0", 0, 0, 30, 40)
        Exchange(Hnd, "LAY", "Layer", True)
        Exchange(Hnd, "LEN", "Length2D", False)
        Assert.Equal("ROADS", CivByHandle(Hnd).Layer)
        Assert.Equal("LAY=ROADS;LEN=50", DataOf(CivByHandle(Hnd)))
    End Sub
End Class
