Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

''' <summary>
''' Labels the edges of an alignment: each straight segment gets the linear templates
''' (MapDefault.LblLinTop above, LblLinBot below) and each curved one the curve templates
''' (LblCrvTop, LblCrvBot), as text at the segment's middle along its direction, turned to read
''' from the south or east when MapDefault.LblTxtOri says so.
''' </summary>
Public Class AliLabEdges
    Inherits Form

    ''' <summary>
    ''' Registry subkey under "MapWorks" where the label layer is kept, so the dialog reopens with
    ''' the layer name entered last time.
    ''' </summary>
    Private ObjKey As String = "AliLabEdg"
    Private AliLst As ComboBox
    Private LabLay As TextBox
    Private TxtSiz As TextBox

    Public Sub New()
        Dim TblLyo As TableLayoutPanel = DialogRows.NewLayout(Me, "Alignment Edge Labels")
        AliLst = DialogRows.AddRow(TblLyo, "Alignment:", New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList})
        LabLay = DialogRows.AddRow(TblLyo, "Label Layer:", New TextBox With {.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "LabLay", "ALIGNMENT-LABELS"))})
        ' The text size starts at the drawing's current Textsize value.
        TxtSiz = DialogRows.AddRow(TblLyo, "Text Size:", New TextBox With {.Text = SupExtDatabase.ActDbs.Textsize.ToString})
        ' Label is passed to DialogRows.AddButtons as the action for the dialog's buttons.
        DialogRows.AddButtons(Me, TblLyo, AddressOf Label)
        AddHandler Load, Sub(sender As Object, e As EventArgs)
                             Using CurTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                 For Each AliNam As String In Alignments.GetList
                                     AliLst.Items.Add(AliNam)
                                 Next
                                 CurTrn.Commit()
                             End Using
                             ' Preselecting the first name means Label's empty-selection check
                             ' only fires when the drawing has no alignments.
                             If AliLst.Items.Count > 0 Then AliLst.SelectedIndex = 0
                         End Sub
    End Sub

    Private Function Label() As Boolean
        If AliLst.SelectedIndex < 0 Then
            MsgBox("No alignment selected.", MsgBoxStyle.Exclamation, Text)
            Return False
        End If
        Dim SizVal As Double
        ' A size that cannot be read, or is zero or negative, stops here before the registry or
        ' the drawing is touched.
        If Not DialogRows.ReadNumber(TxtSiz, "Text Size", SizVal) OrElse SizVal <= 0 Then Return False
        ' The layer name is saved before the alignment is checked, so it is kept even when nothing
        ' is labelled.
        GenRegistry.RegPutValue("MapWorks", ObjKey, "LabLay", LabLay.Text)
        Dim LabCnt As Integer = 0
        Using CurTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim AliInf As Alignments.AlignInfo = Alignments.GetInfo(AliLst.Text)
            ' Returning inside Using disposes the transaction without Commit, so the drawing is
            ' left unchanged.
            If Not AliInf.ValAli Then Return False
            Dim AliPol As Polyline = CType(CurTrn.GetObject(AliInf.HorOid, OpenMode.ForRead), Polyline)
            Dim LayOid As ObjectId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, LabLay.Text, -1)
            Dim ModSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            ' An open polyline with 4 vertices has 3 segments. A closed one has 4, and the fourth
            ' joins vertex 3 back to vertex 0 through the Mod on the next line.
            Dim SegNum As Integer = If(AliPol.Closed, AliPol.NumberOfVertices, AliPol.NumberOfVertices - 1)
            For SegIdx As Integer = 0 To SegNum - 1
                Dim BegPnt As Point3d = AliPol.GetPoint3dAt(SegIdx)
                Dim EndPnt As Point3d = AliPol.GetPoint3dAt((SegIdx + 1) Mod AliPol.NumberOfVertices)
                ' A bulge of 0 marks a straight segment. Any other value marks an arc, and that
                ' segment takes the curve templates.
                Dim BulVal As Double = AliPol.GetBulgeAt(SegIdx)
                Dim TopStr, BotStr As String
                Dim MidPnt As Point3d
                If BulVal = 0 Then
                    TopStr = MapCommon.LinTplEval(BegPnt, EndPnt, MapDefault.LblLinTop)
                    BotStr = MapCommon.LinTplEval(BegPnt, EndPnt, MapDefault.LblLinBot)
                    MidPnt = New Point3d((BegPnt.X + EndPnt.X) / 2.0, (BegPnt.Y + EndPnt.Y) / 2.0, (BegPnt.Z + EndPnt.Z) / 2.0)
                Else
                    Using SegCrv As New ExtCurveX(BegPnt, EndPnt, BulVal)
                        ' Arc segments for which ExtCurveX reports no solution get no labels at
                        ' all.
                        If Not SegCrv.CrvSol Then Continue For
                        TopStr = MapCommon.CrvTplEval(SegCrv, MapDefault.LblCrvTop)
                        BotStr = MapCommon.CrvTplEval(SegCrv, MapDefault.LblCrvBot)
                        MidPnt = SegCrv.ArcMid
                    End Using
                End If
                ' Text runs along the chord; turned half a turn when it would read upside down.
                Dim TxtAng As Double = Math.Atan2(EndPnt.Y - BegPnt.Y, EndPnt.X - BegPnt.X)
                ' Example: a chord from (10,0) to (0,0) gives Atan2 = π, which is above π/2, so
                ' the angle becomes 2π and the text reads left to right. Exactly -π/2 is flipped;
                ' exactly +π/2 is not.
                If MapDefault.LblTxtOri AndAlso (TxtAng > Math.PI / 2.0 OrElse TxtAng <= -Math.PI / 2.0) Then TxtAng += Math.PI
                ' The offset is the left-hand normal of the text direction, scaled by 0.75 × size.
                ' With angle 0 and size 2 it is (0, 1.5), so the top text sits 1.5 above the
                ' midpoint and the bottom text 1.5 below. After a flip the normal turns as well.
                Dim OfsVec As New Vector3d(-Math.Sin(TxtAng) * SizVal * 0.75, Math.Cos(TxtAng) * SizVal * 0.75, 0)
                For Each LabItm As KeyValuePair(Of String, Point3d) In New KeyValuePair(Of String, Point3d)() {
                        New KeyValuePair(Of String, Point3d)(TopStr, MidPnt + OfsVec), New KeyValuePair(Of String, Point3d)(BotStr, MidPnt - OfsVec)}
                    ' A template that yields an invalid string adds no text and is not counted.
                    If Not GenStrings.IsValid(LabItm.Key) Then Continue For
                    Dim LabTxt As New DBText
                    LabTxt.SetDatabaseDefaults()
                    LabTxt.TextString = LabItm.Key
                    LabTxt.Height = SizVal
                    LabTxt.Rotation = TxtAng
                    ' With centred justification, AlignmentPoint is the point that places the
                    ' text.
                    LabTxt.HorizontalMode = TextHorizontalMode.TextCenter
                    LabTxt.VerticalMode = TextVerticalMode.TextVerticalMid
                    LabTxt.AlignmentPoint = LabItm.Value
                    LabTxt.Position = LabItm.Value
                    LabTxt.LayerId = LayOid
                    ModSpc.AppendEntity(LabTxt)
                    ' The new text must be registered with the transaction after it is appended,
                    ' so that it is committed with the transaction.
                    CurTrn.AddNewlyCreatedDBObject(LabTxt, True)
                    LabCnt += 1
                Next
            Next
            CurTrn.Commit()
        End Using
        ' The count covers texts actually created, at most two per segment.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Edge Labels Added: " & LabCnt, True)
        Return True
    End Function

End Class
