Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

''' <summary>
''' Contour generation: draws the contours of a surface at every minor interval between its lowest
''' and highest elevation as polylines at their elevation; every n-th level is a major contour, on
''' its own layer and colour (MapDefault.SurColMaj / SurColMin).
''' </summary>
Public Class SurContour
    Inherits Form

    ''' <summary>
    ''' Key under "MapWorks" in the registry that holds this dialog's last-used values, so each
    ''' reopening starts from the previous run's settings.
    ''' </summary>
    Private ObjKey As String = "SurConGen"
    Private SurLst As ComboBox
    Private MinInt As TextBox
    Private MajEvr As NumericUpDown
    Private MinLay As TextBox
    Private MajLay As TextBox

    ''' <summary>
    ''' Each field loads its last saved value and falls back to a default: MapDefault.SurDrwInt for
    ''' the interval, 5 for major spacing, and CONTOUR-MINOR / CONTOUR-MAJOR for the layers.
    ''' </summary>
    Public Sub New()
        Dim TblLyo As TableLayoutPanel = DialogRows.NewLayout(Me, "Surface Contours")
        SurLst = DialogRows.AddRow(TblLyo, "Surface:", DialogRows.SurfaceList())
        MinInt = DialogRows.AddRow(TblLyo, "Minor Interval:", New TextBox With {.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "MinInt", CStr(MapDefault.SurDrwInt)))})
        MajEvr = DialogRows.AddRow(TblLyo, "Major Every:", New NumericUpDown With {.Minimum = 1, .Maximum = 100, .Value = CInt(GenRegistry.RegGetValue("MapWorks", ObjKey, "MajEvr", 5))})
        MinLay = DialogRows.AddRow(TblLyo, "Minor Layer:", New TextBox With {.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "MinLay", "CONTOUR-MINOR"))})
        MajLay = DialogRows.AddRow(TblLyo, "Major Layer:", New TextBox With {.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "MajLay", "CONTOUR-MAJOR"))})
        DialogRows.AddButtons(Me, TblLyo, AddressOf Generate)
    End Sub

    Private Function Generate() As Boolean
        If SurLst.SelectedIndex < 0 Then
            MsgBox("No surface selected.", MsgBoxStyle.Exclamation, Text)
            Return False
        End If
        Dim IntVal As Double
        If Not DialogRows.ReadNumber(MinInt, "Minor Interval", IntVal) Then Return False
        ' A zero or negative interval is refused here because the level loop below divides by it
        ' and advances by it.
        If IntVal <= 0 Then
            MsgBox("Minor Interval must be above 0.", MsgBoxStyle.Exclamation, Text)
            Return False
        End If
        ' Settings are stored only after the input has passed validation, so a rejected value is
        ' never remembered.
        GenRegistry.RegPutValue("MapWorks", ObjKey, "MinInt", MinInt.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "MajEvr", CInt(MajEvr.Value))
        GenRegistry.RegPutValue("MapWorks", ObjKey, "MinLay", MinLay.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "MajLay", MajLay.Text)
        Dim SurNam As String = SurLst.Text
        Dim ConCnt As Integer = 0
        Using CurTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' The elevation range of the surface's points.
            Dim MinElv As Double = Double.MaxValue, MaxElv As Double = Double.MinValue
            For Each SurPnt As Point3d In Surfaces.GetPoints(SurNam)
                MinElv = Math.Min(MinElv, SurPnt.Z) : MaxElv = Math.Max(MaxElv, SurPnt.Z)
            Next
            Dim MinOid As ObjectId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, MinLay.Text, MapDefault.SurColMin)
            Dim MajOid As ObjectId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, MajLay.Text, MapDefault.SurColMaj)
            Dim ModSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            ' Levels are whole multiples of the interval counted from zero. For example, MinElv
            ' 101.3 and IntVal 2 give Ceiling(50.65) = 51, so the first level is 102. MinElv -3.5
            ' gives Ceiling(-1.75) = -1, so the first level is -2.
            Dim LvlIdx As Long = If(MinElv <= MaxElv, CLng(Math.Ceiling(MinElv / IntVal)), 1)
            ' The top level may equal MaxElv. With the example above and MaxElv 110, the levels
            ' are 102, 104, …, 110.
            While MinElv <= MaxElv AndAlso LvlIdx * IntVal <= MaxElv
                Dim ConElv As Double = LvlIdx * IntVal
                ' The index, not the elevation, decides which levels are major. With interval 2
                ' and every 5, levels 10, 20, … are major, and so is level 0 (index 0).
                Dim IsMaj As Boolean = (LvlIdx Mod CLng(MajEvr.Value)) = 0
                For Each ConPts As List(Of Point3d) In Surfaces.Contours(SurNam, ConElv)
                    ' A single point cannot form a polyline, so it is skipped and not counted.
                    If ConPts.Count < 2 Then Continue For
                    Dim ConPln As New Polyline
                    ConPln.SetDatabaseDefaults()
                    Dim PntCnt As Integer = ConPts.Count
                    ' A run whose last point repeats its first is drawn as a closed polyline
                    ' without the duplicate vertex. For example, 5 points with first = last become
                    ' 4 vertices, and Closed supplies the fifth segment.
                    Dim IsCls As Boolean = PntCnt > 2 AndAlso ConPts(0).IsEqualTo(ConPts(PntCnt - 1))
                    If IsCls Then PntCnt -= 1
                    For PntIdx As Integer = 0 To PntCnt - 1
                        ' Zero bulge and widths give straight segments. Each point's Z is dropped,
                        ' because the whole polyline sits at ConElv through its Elevation
                        ' property.
                        ConPln.AddVertexAt(PntIdx, New Point2d(ConPts(PntIdx).X, ConPts(PntIdx).Y), 0, 0, 0)
                    Next
                    ConPln.Closed = IsCls
                    ConPln.Elevation = ConElv
                    ConPln.LayerId = If(IsMaj, MajOid, MinOid)
                    ModSpc.AppendEntity(ConPln)
                    ' The new entity must be registered with the transaction so that Commit keeps
                    ' it.
                    CurTrn.AddNewlyCreatedDBObject(ConPln, True)
                    ConCnt += 1
                Next
                LvlIdx += 1
            End While
            CurTrn.Commit()
        End Using
        ' The reported count is polylines drawn, not levels, because one level can yield several
        ' separate lines.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Contours Generated: " & ConCnt, True)
        Return True
    End Function

End Class
