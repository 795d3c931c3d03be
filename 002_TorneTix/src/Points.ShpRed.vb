' Imports point features from an ESRI shapefile as survey points in the active drawing. Choosing a
' .shp file fills the field combos and the extended-data grid from the matching .dbf field list.
' Accept then reads each record's location and attribute dictionary, copies the chosen fields onto
' a SurveyPoint, and posts the whole list to the named point group inside one transaction. The
' classification in ClsNam goes into AppSupport.AppUdpCls during the import and is reset to
' "Unclassified" when the form closes.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class PntShapeRead
    ''' <summary>
    ''' Path of the .dbf beside the chosen .shp, set only when a file is picked.
    ''' </summary>
    Private DbfFil As String = ""
    Private ObjKey As String = "PntShpRed"
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        Dim Fail As String = ""
        If IsValid(ClsNam.Text) Then AppSupport.AppUdpCls = ClsNam.Text
        Dim Pnts As New List(Of SurveyPoint)
        Using ESRI As New ShapeFile
            ESRI.Open(ShpFil.Text)
            If ESRI.FileType = ShapeSupport.ShapeType.Point Or ESRI.FileType = ShapeSupport.ShapeType.PointZ Then
                ActEdt.EchoString("DS> Collecting Shape Points ... ", False)
                Dim Cnt As Integer = ESRI.Count
                For Pcv As Integer = 0 To Cnt - 1
                    Dim NewPnt As New SurveyPoint
                    NewPnt.Location = ESRI.ReadPoint(Pcv)
                    Dim ShpDat As Dictionary(Of String, String) = ESRI.ReadData(Pcv)
                    ' Each placeholder text means the value is left to the SurveyPoint and its
                    ' Location. Any other text is used as a key into the record dictionary, and
                    ' the indexer throws if no such field exists.
                    If PntFld.Text <> "<Auto>" Then NewPnt.Point = ShpDat(PntFld.Text)
                    If NorFld.Text <> "<ShapeNorth>" Then NewPnt.Northing = ShpDat(NorFld.Text)
                    If EasFld.Text <> "<ShapeEast>" Then NewPnt.Easting = ShpDat(EasFld.Text)
                    If ElvFld.Text <> "<ShapeElev>" Then NewPnt.Elevation = ShpDat(ElvFld.Text)
                    ' DesFld has no placeholder, so empty text means no description is read.
                    If IsValid(DesFld.Text) Then NewPnt.RawDescription = ShpDat(DesFld.Text)
                    Dim ObjUdp As New Dictionary(Of String, String)
                    For Ecv As Integer = 0 To ExtGrd.RowCount - 1
                        ' Column 0 is the include checkbox and column 1 the field name, in the
                        ' order ShpSel_Click adds them.
                        If ExtGrd(0, Ecv).Value = True Then ObjUdp.Add(ExtGrd(1, Ecv).Value, ShpDat(ExtGrd(1, Ecv).Value))
                    Next
                    ' Extended is set only when at least one field is ticked.
                    If ObjUdp.Count > 0 Then NewPnt.Extended = ObjUdp
                    Pnts.Add(NewPnt)
                Next
                ActEdt.EchoString("DS> Collecting Shape Points ... Done.", True)
            Else
                Fail = "Shape File Does Not Contain Points !!!"
            End If
        End Using
        ' A file of the wrong type leaves Pnts empty, so it also lands here and gets the same
        ' message. So does a point file with no records.
        If Pnts.Count > 0 Then
            ActEdt.EchoString("DS> Posting Collected Points ... ", False)
            Using ActTra As Transaction = ActDbs.TransactionManager.StartTransaction
                Points.Add(Pnts, False, GrpLst.Text)
                ActTra.Commit()
            End Using
            ActEdt.EchoString("DS> Posting Collected Points ... Done.", True)
        Else
            Fail = "Shape File Does Not Contain Points !!!"
        End If
        ' On failure the form stays open so another file can be chosen.
        If IsValid(Fail) Then
            MsgBox(Fail, MsgBoxStyle.Exclamation + vbOKOnly, Me.Text)
        Else
            Me.Close()
        End If
    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, including after a successful Accept, so the classification never
        ' outlives the form.
        AppSupport.AppUdpCls = "Unclassified"
    End Sub
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If DarkTheme(ActEdt()) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text
        ' The transaction only wraps reading group names and is disposed without a commit.
        Using ActTra As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim ActLst As List(Of String) = Points.GroupNames()
            If ActLst.Count > 0 Then GrpLst.Items.AddRange(ActLst.ToArray)
        End Using
        ClsNam.Text = AppUdpCls
        ' The classification name is shown but can't be edited; it comes from the shape file name.
        ClsLab.Enabled = False
        ClsNam.Enabled = False
        Call FieldReset()
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ActEdt.ShowHelp(ObjKey)
    End Sub
    Private Sub ShpSel_Click(sender As System.Object, e As System.EventArgs) Handles ShpSel.Click
        Using ShpDlg As New OpenFileDialog
            ShpDlg.Filter = "ESRI Files (*.shp)|*.shp"
            ShpDlg.Title = "Select Shape File"
            If ShpDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim ShpNam As String = System.IO.Path.GetFileNameWithoutExtension(ShpDlg.FileName)
                ClsNam.Text = ShpNam
                ShpFil.Text = ShpDlg.FileName
                ' For example, Survey.shp maps to Survey.dbf in the same folder.
                DbfFil = System.IO.Path.ChangeExtension(ShpFil.Text, ".dbf")
                If System.IO.File.Exists(DbfFil) Then
                    ' Reset first, so earlier field names and grid rows don't pile up when a
                    ' second file is picked.
                    Call FieldReset()
                    Dim FldLst As List(Of GenDataTable.DataField) = GenDataTable.DbfFields(DbfFil)
                    For Each FldDef As GenDataTable.DataField In FldLst
                        PntFld.Items.Add(FldDef.FldNam)
                        NorFld.Items.Add(FldDef.FldNam)
                        EasFld.Items.Add(FldDef.FldNam)
                        ElvFld.Items.Add(FldDef.FldNam)
                        DesFld.Items.Add(FldDef.FldNam)
                        ' Every field starts ticked for extended data, followed by its name, type,
                        ' length and decimals.
                        ExtGrd.Rows.Add(New Object() {True, FldDef.FldNam, FldDef.FldTyp, FldDef.FldLen, FldDef.FldDec})
                    Next
                    ExtGrd.CurrentCell = Nothing
                    ' The group defaults to the file name in upper case, so Survey.shp gives
                    ' SURVEY.
                    GrpLst.Text = ShpNam.ToUpper
                    Accept.Enabled = True
                Else
                    MsgBox("Corresponding Data File Missing !!!", MsgBoxStyle.Exclamation + vbOKOnly, Me.Text)
                    ' Accept stays disabled until a shape file with a matching .dbf is chosen.
                    Accept.Enabled = False
                End If

            End If
        End Using
    End Sub
    ''' <summary>
    ''' Puts the placeholder entry first in each coordinate and point combo. DesFld gets no
    ''' placeholder and its text is left as it was.
    ''' </summary>
    Private Sub FieldReset()
        PntFld.Items.Clear()
        NorFld.Items.Clear()
        EasFld.Items.Clear()
        ElvFld.Items.Clear()
        DesFld.Items.Clear()
        PntFld.Items.Add("<Auto>")
        NorFld.Items.Add("<ShapeNorth>")
        EasFld.Items.Add("<ShapeEast>")
        ElvFld.Items.Add("<ShapeElev>")
        PntFld.Text = "<Auto>"
        NorFld.Text = "<ShapeNorth>"
        EasFld.Text = "<ShapeEast>"
        ElvFld.Text = "<ShapeElev>"
        ExtGrd.Rows.Clear()
    End Sub
End Class
