' A WinForms dialog inside AutoCAD collects settings for sampling a lidar file (.las or .laz)
' along a section series of an alignment. On load it restores each setting from the MapWorks
' registry area and fills the layer, alignment and series lists, and on close it writes those
' settings back. Picking an alignment or a section in the drawing selects the matching alignment
' or series name in the lists. Three helpers work on sampled points: BreakGapDist splits an
' ordered run wherever a gap is too wide, SortByChain orders points by a nearest-neighbour walk
' starting from the smallest offset, and SortByOffset is a comparer for sorting by offset.
Imports System.IO
Imports System.Windows.Forms

Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Imports TorneTix.Civil
Imports TorneTix.General

Public Class SecSampleLidar
    Private AliDic As New Dictionary(Of String, ObjectId)
    ''' <summary>
    ''' Serves as the registry subkey for every saved setting and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "SecSmpLid"

    ''' <summary>
    ''' A sampled point with its offset, which is the value SortByOffset and SortByChain start their
    ''' ordering from.
    ''' </summary>
    Public Structure OffsetPoint
        Dim PntLoc As Point3d
        Dim ClsVal As Integer
        Dim OfsVal As Double
    End Structure

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If ActEdt.DarkTheme = True Then DotNetSupp.GenForms.SetDark(Me, AppUseBlu)

        If Debugger.IsAttached = False Then Me.Text = "MapWorks " & Me.Text

        ' The last argument of each read is the default used when nothing has been stored yet.
        OfsTol.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "OfsTol", "5.0")
        ClsStr.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "ClsStr", "2")
        DrwLay.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "DrwLay", "LidarSamples")
        SnpLin.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "SnpLin", True)
        OrdOfs.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "OrdOfs", True)
        OrdCha.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "OrdCha", False)
        BrkGap.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "BrkGap", True)
        GapDis.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "GapDis", "2.5")
        DrpEnd.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "DrpEnd", True)

        'Output
        DrwLst.Items.AddRange(New String() {"3dPolyline", "Points"})
        ' The output list offers only "3dPolyline" and "Points", and defaults to "3dPolyline".
        DrwLst.Text = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "DrwLst", "3dPolyline")

        ' The transaction is disposed without a commit, since it is only used to read layers and
        ' alignments.
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            DrwLay.Items.AddRange(LayerList(ActDbs, False).ToArray)
            Dim AliNam As List(Of String) = Alignments.GetList
            AliLst.Items.AddRange(AliNam.ToArray)
        End Using

        ' Setting SelectedIndex fires AliLst_SelectedIndexChanged, which fills the series list.
        ' With no alignments there is nothing to sample, so Accept stays disabled.
        If AliLst.Items.Count > 0 Then
            AliLst.SelectedIndex = 0
        Else
            Accept.Enabled = False
        End If

        ' Under a debugger the file box is prefilled so testing can skip the file dialog.
        If Debugger.IsAttached Then FilNam.Text = "E:\MapData\PointClouds\Lidar House\House.laz"
    End Sub
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' Saves under the same keys that MainForm_Load reads, so the next opening of the form
        ' restores these values.
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "DrwLst", DrwLst.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "DrwLay", DrwLay.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "OfsTol", OfsTol.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "ClsStr", ClsStr.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "SnpLin", SnpLin.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "OrdOfs", OrdOfs.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "OrdCha", OrdCha.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "BrkGap", BrkGap.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "GapDis", GapDis.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "DrpEnd", DrpEnd.Checked)
    End Sub

    ''' <summary>
    ''' Rebuilds the series list from the horizontal alignment of the chosen name. Clearing first
    ''' stops series from an earlier alignment from piling up, and the first series is selected when
    ''' any exist.
    ''' </summary>
    Private Sub AliLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AliLst.SelectedIndexChanged
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim aInfo As Alignments.AlignInfo = Alignments.GetInfo(AliLst.Text)
            Dim aList As List(Of String) = ComSections.GetSeriesNames(aInfo.HorOid)
            SerLst.Items.Clear()
            SerLst.Items.AddRange(aList.ToArray)
            If SerLst.Items.Count > 0 Then SerLst.SelectedIndex = 0
        End Using
    End Sub
    Private Sub AliPik_Click(sender As Object, e As EventArgs) Handles AliPik.Click
        ' The form is hidden so the user can pick in the drawing. It is shown again at the end,
        ' whether or not the pick succeeded.
        ActEdt.FormHide(Me, False)

        Dim pEntOpt As New PromptEntityOptions(vbLf & "DS> Select Alignment: ")
        pEntOpt.SetRejectMessage(vbLf & "DS> Selection Error !")

        Dim pEntRes As PromptEntityResult = ActEdt.GetEntity(pEntOpt)
        If pEntRes.Status = PromptStatus.OK Then
            Dim selId As ObjectId = pEntRes.ObjectId
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim AliInf As Alignments.AlignInfo = Alignments.GetInfo(selId)
                ' An invalid HorOid means the picked entity is not an alignment, and then nothing
                ' is changed.
                If AliInf.HorOid.IsValid = True Then
                    ' When the name matches a list item, that item is selected, which in turn
                    ' refreshes the series list.
                    AliLst.Text = AliInf.AliNam
                    ActEdt.EchoString("DS> Alignment: " & AliInf.AliNam & " (" & AliInf.BegSta.ToString("0.00") & " > " & AliInf.EndSta.ToString("0.00") & ")", True)
                End If
            End Using
        End If

        ActEdt.FormShow(Me, False)
    End Sub
    Private Sub SerPik_Click(sender As Object, e As EventArgs) Handles SerPik.Click
        Dim pEntOpt As New PromptEntityOptions(vbLf & "DS> Select Alignment: ")
        pEntOpt.SetRejectMessage(vbLf & "DS> Selection Error !")

        Dim pEntRes As PromptEntityResult = ActEdt.GetEntity(pEntOpt)
        If pEntRes.Status = PromptStatus.OK Then
            Dim selId As ObjectId = pEntRes.ObjectId
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim eEnt As Autodesk.AutoCAD.DatabaseServices.Entity = CType(selId.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
                ' Only entities carrying DSMW_SECSRC xdata are used. The series name is read from
                ' the typed value at index 3 of that application's data.
                If eEnt.XdataNames.Contains("DSMW_SECSRC") Then
                    Dim MwData As Array = eEnt.GetXDataForApplication("DSMW_SECSRC").AsArray
                    SerLst.Text = CType(MwData(3), TypedValue).Value.ToString
                End If
            End Using
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ActEdt.ShowHelp(ObjKey)
    End Sub

    Private Sub BrkGap_CheckedChanged(sender As Object, e As EventArgs) Handles BrkGap.CheckedChanged
        ' The gap label and distance only matter when breaking at gaps, so they follow the
        ' checkbox.
        GapLbl.Enabled = BrkGap.Checked
        GapDis.Enabled = BrkGap.Checked
    End Sub
    Private Sub DrwLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DrwLst.SelectedIndexChanged
        ' For "SectionPoly" output, snapping is forced on and locked, and any other choice unlocks
        ' it.
        If DrwLst.Text = "SectionPoly" Then
            SnpLin.Checked = True
            SnpLin.Enabled = False
        Else
            SnpLin.Enabled = True
        End If
    End Sub

    Private Sub FilSel_Click(sender As Object, e As EventArgs) Handles FilSel.Click
        Using dialog As New OpenFileDialog
            dialog.Filter = "All Supported Formats|*.las;*.laz|Lidar Format File (*.las)|*.las|Lidar Compressed File (*.laz)|*.laz"
            dialog.Title = "Select Lidar File"
            If dialog.ShowDialog() = DialogResult.OK Then
                FilNam.Text = dialog.FileName
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Splits an ordered list into runs, starting a new run whenever two consecutive points are at
    ''' least GapDis apart. For example, points at x = 0, 1, 4, 5 with a gap of 2.5 have steps 1, 3
    ''' and 1, giving [0, 1] and [4, 5]. PntLst must hold at least one point because of the index 0
    ''' read.
    ''' </summary>
    Public Function BreakGapDist(ByVal PntLst As List(Of Point3d), ByVal GapDis As Double) As List(Of List(Of Point3d))
        Dim GapLst As New List(Of List(Of Point3d))

        Dim CurPnt As Point3d = PntLst(0)
        Dim CurLst As New List(Of Point3d)({CurPnt})

        For I As Integer = 0 To PntLst.Count - 2
            Dim NxtPnt As Point3d = PntLst(I + 1)
            ' A step exactly equal to GapDis also breaks the run, because the test is >=.
            If SupExtMath.Distance(CurPnt, NxtPnt, False) >= GapDis Then
                GapLst.Add(CurLst)
                CurLst = New List(Of Point3d)({NxtPnt})
            Else
                CurLst.Add(NxtPnt)
            End If
            CurPnt = NxtPnt
        Next
        ' CurLst always holds at least its first point here, so the final run is always added.
        If CurLst.Count > 0 Then GapLst.Add(CurLst)

        Return GapLst
    End Function
    ''' <summary>
    ''' Starts at the point with the smallest OfsVal, then repeatedly appends the nearest point not
    ''' yet taken. Points whose XY, rounded to 2 places, matches a point already taken are skipped,
    ''' so the result can be shorter than the input. For example, A(0,0) with offset -2, B(5,0) with
    ''' offset 3 and C(1,0) with offset 1 come out as A, C, B.
    ''' </summary>
    Public Function SortByChain(ByVal OfsLst As List(Of OffsetPoint)) As List(Of Point3d)
        Dim SrtLst As New List(Of Point3d)
        Dim StrPnt As Point3d
        Dim Dist As Double
        Dim OfsLoc As New List(Of Integer)
        Dim PntPnt As New List(Of Point2d)
        Dim StrVal As Integer = -1
        Dim StrOfs As Double = Double.MaxValue, NxtOfs As Point3d
        For I As Integer = 0 To OfsLst.Count - 1
            If OfsLst(I).OfsVal < StrOfs Then StrOfs = OfsLst(I).OfsVal : NxtOfs = OfsLst(I).PntLoc : StrVal = I
        Next

        StrPnt = NxtOfs
        SrtLst.Add(StrPnt) : PntPnt.Add(StrPnt.Rounded(2).To2D)
        OfsLoc.Add(StrVal)

        Dist = 0.0

        ' OfsLoc holds the indices already taken, and the loop runs until every index is taken.
        While OfsLoc.Count < OfsLst.Count
            Dim StrTmp As Double = Double.MaxValue
            For I As Integer = 0 To OfsLst.Count - 1
                Dim PntTmp As Point3d = OfsLst(I).PntLoc
                Dim PntTmp2 As Point2d = PntTmp.Rounded(2).To2D
                If OfsLoc.Contains(I) = False AndAlso PntPnt.Contains(PntTmp2) = False Then
                    Dist = SupExtMath.Distance(StrPnt, PntTmp, True)
                    If Dist < StrTmp Then
                        StrVal = I
                        StrTmp = Dist
                    End If
                End If
            Next
            ' No candidate was found because all remaining points are XY duplicates, so the walk
            ' stops early.
            If StrTmp = Double.MaxValue Then Exit While
            StrPnt = OfsLst(StrVal).PntLoc : PntPnt.Add(StrPnt.Rounded(2).To2D)
            OfsLoc.Add(StrVal)
            SrtLst.Add(OfsLst(StrVal).PntLoc)
        End While

        Return SrtLst
    End Function
    ''' <summary>
    ''' A comparer for List.Sort that orders by ascending OfsVal, with equal offsets returning 0.
    ''' For example, offsets 1.5 and -0.5 return 1, which puts the -0.5 point first.
    ''' </summary>
    Public Function SortByOffset(ByVal PntOne As OffsetPoint, ByVal PntTwo As OffsetPoint) As Integer
        If PntOne.OfsVal < PntTwo.OfsVal Then Return -1
        If PntOne.OfsVal > PntTwo.OfsVal Then Return 1
        Return 0
    End Function
End Class
