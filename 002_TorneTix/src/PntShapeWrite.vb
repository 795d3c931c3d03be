' Exports the survey points of a chosen point group to an ESRI shapefile set: a .shp, a .shx and a
' .dbf, plus a .prj when the drawing has a projection. Selecting a group loads its points into
' PntLst and fills the field grid with one row per point field, holding its proposed DBF column
' name and type. The user then ticks fields and picks an output file. Accept checks the ticked
' column names and builds a DataTable of attributes while it writes the point geometry, then
' writes the index and the table. PntLst is the state shared between the group handler and Accept.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports DotNetSupp

Imports System.Data
Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' Dialog behind the export. PntLst is replaced every time the group selection changes, and ObjKey
''' is the key passed to the help viewer.
''' </summary>
Public Class PntShapeWrite
    '
    Dim PntLst As List(Of SurveyPoint)
    '
    Dim ObjKey As String = "PntShpWrt"
    '
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        '
        If OutFil.Text.Length > 0 Then
            '
            Dim ColVal As Integer = 0
            '
            Dim ColNam As List(Of String) = New List(Of String)
            '
            Dim SelFlg As Boolean
            ' In this scan the FldNam cell becomes the DBF column name, and the FldHdr cell names
            ' the point property or extended key that the value comes from.
            Dim FldHdr, FldNam As String
            '
            For J As Integer = 0 To Me.FldGrd.RowCount - 1
                '
                SelFlg = CBool(FldGrd.Item("FldInc", J).Value)
                FldHdr = FldGrd.Item("FldHdr", J).Value.ToString()
                FldNam = FldGrd.Item("FldNam", J).Value.ToString()
                '
                If SelFlg Then
                    ' The comparison is exact and case-sensitive, so "CODE" and "Code" are not
                    ' flagged here. If several problems occur, whichever condition was met last
                    ' decides the message.
                    If ColNam.Contains(FldNam) Then ColVal = 1
                    ' dBase field names are limited to 10 characters, so a longer ticked name such
                    ' as "DESCRIPTION" (11) blocks the export.
                    If FldNam.Length > 10 Then ColVal = 2
                    ColNam.Add(FldNam)
                End If
                '
            Next
            '
            If ColVal = 0 Then
                '
                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                    '
                    Dim PntIdx As Integer
                    '
                    If PntLst.Count > 0 Then
                        '
                        Dim PntTab As DataTable
                        '
                        PntTab = New DataTable
                        ' The table is named after the output file's base name, so D:\TEMP\BOO.SHP
                        ' gives "BOO".
                        PntTab.TableName = IO.Path.GetFileNameWithoutExtension(OutFil.Text)
                        '
                        Dim SelCol As Dictionary(Of String, String)
                        ' Maps each DBF column name to its source field. Add cannot meet a
                        ' repeated key here because the scan above already rejected repeated
                        ' FldNam values.
                        SelCol = New Dictionary(Of String, String)
                        '
                        Dim ShpFld As String
                        Dim PntFld As String
                        Dim PntTyp As String
                        '
                        For I As Integer = 0 To Me.FldGrd.RowCount - 1
                            '
                            If FldGrd.Item("FldInc", I).Value = True Then
                                '
                                ShpFld = FldGrd.Item("FldHdr", I).Value.ToString()
                                PntFld = FldGrd.Item("FldNam", I).Value.ToString()
                                PntTyp = FldGrd.Item("FldTyp", I).Value.ToString()
                                '
                                SelCol.Add(PntFld, ShpFld)
                                '
                                Select Case PntTyp
                                    Case "Double"
                                        ' Only rows typed "Double" get a numeric column. Every
                                        ' other type, including unknown ones, becomes a string
                                        ' column.
                                        PntTab.Columns.Add(PntFld, GetType(System.Double))
                                    Case Else
                                        PntTab.Columns.Add(PntFld, GetType(System.String))
                                End Select
                                '
                            End If
                            '
                        Next
                        '
                        Dim PntExt As Extents3d
                        ' The bounding box is built from each point's Location and is written into
                        ' both file headers.
                        PntExt = New Extents3d
                        '
                        For Each Pnt As SurveyPoint In PntLst
                            PntExt.AddPoint(Pnt.Location)
                        Next
                        '
                        Dim ShpFil, ShxFil, DbfFil As String
                        '
                        ShpFil = IO.Path.ChangeExtension(OutFil.Text, ".shp")
                        ' The .shx and .dbf names come from changing only the extension of ShpFil,
                        ' which was set to lowercase ".shp" first. For example, D:\TEMP\BOO.SHP gives
                        ' BOO.shp, BOO.shx and BOO.dbf.
                        ShxFil = IO.Path.ChangeExtension(ShpFil, ".shx")
                        DbfFil = IO.Path.ChangeExtension(ShpFil, ".dbf")
                        '
                        If IO.File.Exists(ShpFil) Then IO.File.Delete(ShpFil)
                        ' The old .shx and .dbf are removed before writing starts, so if writing
                        ' the .shp fails, stale copies are not left beside it.
                        If IO.File.Exists(ShxFil) Then IO.File.Delete(ShxFil)
                        If IO.File.Exists(DbfFil) Then IO.File.Delete(DbfFil)
                        '
                        ActEdt.EchoString("DS> Writing Shape Geometry ... ")
                        '
                        Dim ShpBin As BinaryWriter
                        ' FileMode.Create truncates any file that still exists at this path.
                        ShpBin = New BinaryWriter(IO.File.Open(ShpFil, FileMode.Create))
                        '
                        Dim ObjTyp As Integer
                        Dim ObjLen As Integer
                        ' ObjLen and FilLen hold lengths in 16-bit words, the unit the shapefile
                        ' format uses for lengths and offsets.
                        Dim FilLen As Integer
                        '
                        Try
                        ' The header is 100 bytes: nine 4-byte integers (36) and eight doubles
                        ' (64). The fields the format stores big-endian go through
                        ' GenConvert.EndianInteger, and the rest are written in BinaryWriter's
                        ' little-endian order.
                        ShpBin.Write(GenConvert.EndianInteger(9994)) ' File Code
                        ShpBin.Write(GenConvert.EndianInteger(0))    ' Unused
                        ShpBin.Write(GenConvert.EndianInteger(0))    ' Unused
                        ShpBin.Write(GenConvert.EndianInteger(0))    ' Unused
                        ShpBin.Write(GenConvert.EndianInteger(0))    ' Unused
                        ShpBin.Write(GenConvert.EndianInteger(0))    ' Unused
                        ' This is a placeholder that is overwritten at byte 24 once all records
                        ' are written and the size is known.
                        ShpBin.Write(CInt(0))                        ' File Length
                        ShpBin.Write(CInt(1000))                     ' File Version
                        ' Shape type 1 is Point in the shapefile format.
                        ShpBin.Write(CInt(1))                        ' File Type
                        ShpBin.Write(PntExt.MinPoint.X)              ' Minimum X
                        ShpBin.Write(PntExt.MinPoint.Y)              ' Minimum Y
                        ShpBin.Write(PntExt.MaxPoint.X)              ' Maximum X
                        ShpBin.Write(PntExt.MaxPoint.Y)              ' Maximum Y
                        ShpBin.Write(PntExt.MinPoint.Z)              ' Minimum Z
                        ShpBin.Write(PntExt.MaxPoint.Z)              ' Maximum Z
                        ShpBin.Write(CDbl(0))                        ' Unused
                        ShpBin.Write(CDbl(0))                        ' Unused
                        '
                        ActEdt.ProgressInit("Processing:", PntLst.Count)
                        '
                        For Each Pnt As SurveyPoint In PntLst
                            '
                            PntIdx = PntIdx + 1
                            ' The content is 10 words, or 20 bytes: a 4-byte shape type plus two
                            ' 8-byte coordinates. With the 8-byte record header, each record takes
                            ' 28 bytes.
                            ObjTyp = 10
                            '
                            ShpBin.Write(GenConvert.EndianInteger(PntIdx)) ' Record Number
                            ShpBin.Write(GenConvert.EndianInteger(ObjTyp)) ' Record Length
                            ' The per-record shape type is little-endian, unlike the two header
                            ' integers before it.
                            ShpBin.Write(CInt(1))                          ' Shape Type
                            ' Only Easting and Northing are written. A type 1 record has no Z
                            ' value.
                            ShpBin.Write(Pnt.Easting)                      ' X Value
                            ShpBin.Write(Pnt.Northing)                     ' Y Value
                            '
                            ' DBF Writing
                            '
                            Dim DatRow As DataRow
                            ' One row is added per point, in the same order as the geometry
                            ' records, so DBF row N describes shape record N.
                            DatRow = PntTab.Rows.Add()
                            '
                            Dim ExtLst As Dictionary(Of String, String)
                            ExtLst = Pnt.Extended
                            '
                            Dim DatNam, ColHdr As String
                            Dim DatVal As Object
                            For Each DatCol As DataColumn In PntTab.Columns
                                DatNam = DatCol.ColumnName
                                ' Every table column came from a ticked row, so this lookup always
                                ' finds a source field.
                                ColHdr = SelCol.Item(DatNam)
                                ' A cell stays DBNull unless a value is found below.
                                DatVal = DBNull.Value
                                '
                                If ColHdr.Contains("¦") OrElse ColHdr.Contains("|") Then
                                    ' Field names containing "¦" or "|" are read from the point's
                                    ' Extended dictionary. A point that lacks that key leaves the cell empty.
                                    If ExtLst.ContainsKey(ColHdr) Then DatVal = ExtLst.Item(ColHdr)
                                Else
                                    ' This is a late-bound read of the property named by the
                                    ' source field. A name with no matching member raises an
                                    ' exception, which passes through the Finally below.
                                    DatVal = CallByName(Pnt, ColHdr, CallType.Get)
                                End If
                                '
                                DatRow.Item(DatNam) = DatVal
                                '
                            Next
                            '
                            ActEdt.ProgressBump()
                            '
                        Next
                        '
                        ActEdt.ProgressStop()
                        '
                        ' Fix Length
                        ' 
                        '
                        ShpBin.BaseStream.Seek(24, SeekOrigin.Begin)
                        ' The file length is in words. For three points it is 100 + 3 × 28 = 184
                        ' bytes, written as 92.
                        FilLen = ShpBin.BaseStream.Length / 2
                        ShpBin.Write(GenConvert.EndianInteger(FilLen))
                        '
                        Finally
                        ' The writer is closed even when a record fails. The exception then
                        ' propagates, so the .shx, .dbf and .prj are not written.
                        ShpBin.Close()
                        End Try
                        ActEdt.EchoString("DS> Writing Shape Geometry ... Done.", True)
                        '
                        ActEdt.EchoString("DS> Writing Shape Index ... ")
                        '
                        Dim ShxBin As BinaryWriter
                        ShxBin = New BinaryWriter(IO.File.Open(ShxFil, FileMode.Create))
                        '
                        Dim ObjOff As Integer
                        ' Every point record has the same 10-word content length used in the .shp.
                        ObjLen = 10
                        '
                        ShxBin.Write(GenConvert.EndianInteger(9994)) ' File Code
                        '
                        For I As Integer = 1 To 5
                            ' This writes the five unused big-endian integers that follow the file
                            ' code.
                            ShxBin.Write(GenConvert.EndianInteger(0))  ' Unused
                        Next
                        '
                        ShxBin.Write(CInt(0))                        ' File Length
                        ShxBin.Write(CInt(1000))                     ' File Version
                        ShxBin.Write(CInt(1))                        ' File Type
                        ' The index header repeats the .shp header field for field, except for the
                        ' file length patched later.
                        ShxBin.Write(PntExt.MinPoint.X)              ' Minimum X
                        ShxBin.Write(PntExt.MinPoint.Y)              ' Minimum Y
                        ShxBin.Write(PntExt.MaxPoint.X)              ' Maximum X
                        ShxBin.Write(PntExt.MaxPoint.Y)              ' Maximum Y
                        ShxBin.Write(PntExt.MinPoint.Z)              ' Minimum Z
                        ShxBin.Write(PntExt.MaxPoint.Z)              ' Maximum Z
                        ShxBin.Write(CDbl(0))                        ' Unused
                        ShxBin.Write(CDbl(0))                        ' Unused
                        '
                        For I As Integer = 0 To PntLst.Count - 1
                            '
                            ObjOff = 100 + (I * 28)
                            '
                            ShxBin.Write(GenConvert.EndianInteger(ObjOff / 2)) ' Record Offset
                            ShxBin.Write(GenConvert.EndianInteger(ObjLen))     ' Record Length
                            '
                        Next
                        '
                        ShxBin.BaseStream.Seek(24, SeekOrigin.Begin)
                        ' The index is 100 + 8 bytes per point. Three points give 124 bytes,
                        ' written as 62.
                        FilLen = ShxBin.BaseStream.Length / 2
                        ShxBin.Write(GenConvert.EndianInteger(FilLen))
                        '
                        ShxBin.Close()
                        ActEdt.EchoString("DS> Writing Shape Index ... Done.", True)
                        '
                        ActEdt.EchoString("DS> Writing Shape Database ... ")
                        ' The rows were added in point order, so the DBF records line up with the
                        ' shape records.
                        GenDataTable.SaveDBF(PntTab, DbfFil)
                        ActEdt.EchoString("DS> Writing Shape Database ... Done.", True)
                        '
                        ' Save Projection Information
                        '
                        Dim CurWkt As String
                        ' The WKT text is looked up from the drawing's projection code. The .prj
                        ' is written only when GenStrings.IsValid accepts it.
                        CurWkt = Project.WktInfo(Project.DwgCodeGet())
                        If GenStrings.IsValid(CurWkt) Then
                            Dim PrjFil As String
                            PrjFil = System.IO.Path.ChangeExtension(ShpFil, ".prj")
                            ' The .prj takes the .shp path with only its extension changed, like
                            ' the other companion files.
                            IO.File.WriteAllText(PrjFil, CurWkt)
                        End If
                        '
                        If GrpLst.Items.Contains("TempPointGroup") Then
                            ' The temporary group is deleted only after all files have been
                            ' written. A failed export skips this step.
                            Points.GroupDelete("TempPointGroup")
                        End If
                        '
                        Me.Close()
                        '
                    Else
                        ' For an empty group no files are created or deleted, but the transaction
                        ' below is still committed.
                        MsgBox("Point Group Empty", MsgBoxStyle.Exclamation, Me.Text)
                    End If
                    '
                    Trans.Commit()
                    '
                End Using
                '
            Else
                '
                Dim MsgStr As String
                MsgStr = ""
                '
                Select Case ColVal
                    ' A ColVal of 1 means a repeated column name, and 2 means a name longer than
                    ' 10 characters.
                    Case 1
                        MsgStr = "Duplicate Column Name Detected"
                    Case 2
                        MsgStr = "Column Name(s) Exceed 10 Characters"
                End Select
                '
                MsgBox(MsgStr, MsgBoxStyle.Exclamation, Me.Text)
                '
            End If
            '
        Else
            ' Accept does nothing further until an output path is set, either through ShpSel or
            ' the debugger default.
            MsgBox("No Output File Specified", MsgBoxStyle.Exclamation, Me.Text)
        End If
        '
    End Sub
    '
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        '
        Me.Close()
        '
    End Sub
    '
    Private Sub GrpLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrpLst.SelectedIndexChanged
        '
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction()
            '
            Dim PntCol, PntTyp As String
            '
            PntLst = Points.GetGroup(GrpLst.Text)
            '
            Dim FldLst As List(Of String)
            ' The field list of the newly selected group drives the grid rows. The old rows are
            ' cleared first, so the ticks from the previous group are lost.
            FldLst = PointList.FieldList(PntLst, False)
            '
            FldGrd.Rows.Clear()
            '
            For Each PntFld As String In FldLst
                '
                PntCol = StripSpecial(PntFld.ToUpper, "")
                ' String is the default type. Only the named coordinate fields below change it.
                PntTyp = "String"
                '
                If PntCol.Length > 10 Then
                    ' Names longer than 10 characters keep their first and last five characters.
                    ' For example, "CONSTRUCTIONCODE" becomes "CONSTNCODE". Two long names can
                    ' shorten to the same value, which SelAll and Accept then treat as duplicates.
                    PntCol = PntCol.Substring(0, 5) & PntCol.Substring(PntCol.Length - 5, 5)
                End If
                '
                Select Case PntFld.ToUpper()
                    Case "POINT", "DESCRIPTION", "RAWDESCRIPTION", "FULLDESCRIPTION"
                        PntTyp = "String"
                    ' These fields get numeric DBF columns.
                    Case "NORTHING", "EASTING", "ELEVATION"
                        PntTyp = "Double"
                    ' Any other field, including extended ones, leaves PntTyp as "String". The
                    ' loop below does not change it.
                    Case Else
                        '
                        Dim NumFlg As Boolean = False
                        '
                        For Each Pnt As SurveyPoint In PntLst
                            ' Points without an Extended dictionary are skipped.
                            If Pnt.Extended IsNot Nothing Then
                                For Each Key As KeyValuePair(Of String, String) In Pnt.Extended
                                    Dim KeyNam As String
                                    Dim KeyVal As String
                                    '
                                    KeyNam = Key.Key.ToUpper
                                    KeyVal = Key.Value
                                    '
                                    If KeyNam.Equals(PntFld.ToUpper) Then
                                        If Not IsNumeric(KeyVal) Then
                                            NumFlg = False
                                        End If
                                    End If
                                    '
                                Next
                            End If
                            '
                        Next
                        '
                End Select
                '
                Me.FldGrd.Rows.Add(IIf(FldGrd.RowCount < 5, True, False), PntFld, PntCol, PntTyp)
                '
            Next
            '
            Me.FldGrd.CurrentCell = Nothing
            '
            Trans.Commit()
        End Using
        '
    End Sub
    '
    Private Sub GrpTmp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrpTmp.Click
        '
        ActEdt.FormHide(Me)
        '
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction()
            '
            If Points.GroupMakeTemp() Then
                ' The temporary group's name is added to the list and selected. Accept later
                ' recognises this name and deletes the group after exporting.
                CheckAdd(GrpLst, "TempPointGroup")
                GrpLst.Text = "TempPointGroup"
            End If
            '
            Trans.Commit()
            '
        End Using
        '
        ActEdt.FormShow(Me)
        '
    End Sub
    '
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '
    End Sub
    '
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        If ActEdt.DarkTheme Then
            ' The dark styling is applied only when the editor reports a dark theme.
            SetDark(Me, AppUseBlu)
        End If
        '
        If Not System.Diagnostics.Debugger.IsAttached Then
            ' The title gets a prefix only when no debugger is attached.
            Me.Text = "MapWorks " & Me.Text
        End If
        '
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            '
            Dim GrpNams As List(Of String)
            GrpNams = Points.GroupNames()
            If GrpNams.Count > 0 Then
                GrpLst.Items.AddRange(GrpNams.ToArray)
                ' Setting the index to 0 raises SelectedIndexChanged, which loads PntLst and fills
                ' the grid. The SelAll click after this block therefore ticks rows that already
                ' exist.
                GrpLst.SelectedIndex = 0
                ' Accept is enabled only when at least one group exists. ShpSel can enable or
                ' disable it again later.
                Accept.Enabled = True
            End If
            '
        End Using
        '
        SelAll.PerformClick()
        '
        If System.Diagnostics.Debugger.IsAttached Then
            ' Under a debugger, the output path is filled in so Accept can run without the file
            ' dialog.
            OutFil.Text = "D:\TEMP\BOO.SHP"
        End If
        '
    End Sub
    '
    Private Sub SelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelAll.Click
        '
        Dim ColNam As String
        ' Rows are ticked by their column name in upper case. The first row with a given name is
        ' ticked and later ones are unticked, so two rows shortened to "CONSTNCODE" leave only the
        ' first ticked.
        Dim ColLst As List(Of String) = New List(Of String)
        '
        For I As Integer = 0 To Me.FldGrd.RowCount - 1
            '
            ColNam = FldGrd.Item(2, I).Value.ToString().ToUpper()
            '
            If Not ColLst.Contains(ColNam) Then
                Me.FldGrd.Item(0, I).Value = True
                ColLst.Add(ColNam)
            Else
                Me.FldGrd.Item(0, I).Value = False
            End If
            '
        Next
        '
    End Sub
    '
    Private Sub SelNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelNon.Click
        '
        For I As Integer = 0 To Me.FldGrd.RowCount - 1
            ' Clears every tick, which leaves no columns until rows are ticked again.
            Me.FldGrd.Item(0, I).Value = False
        Next
        '
    End Sub
    '
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        '
        ActEdt.ShowHelp(ObjKey)
        '
    End Sub
    '
    Private Sub ShpSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShpSel.Click
        '
        Using ShpDlg As SaveFileDialog = New SaveFileDialog
            '
            ShpDlg.Filter = "ESRI Files (*.shp)|*.shp"
            ' The dialog offers only .shp names. The companion files are derived from the chosen
            ' name.
            ShpDlg.Title = "Designate Shape File"
            '
            Dim ShpFil As String
            '
            If ShpDlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ShpFil = IO.Path.GetFileNameWithoutExtension(ShpDlg.FileName)
                ' The base name must fit the 8 characters of an 8.3 name. "BOO" is accepted, but
                ' "SURVEYPTS" (9 characters) is rejected and disables Accept.
                If ShpFil.Length <= 8 Then
                    OutFil.Text = ShpDlg.FileName
                    Accept.Enabled = True
                Else
                    MsgBox("8.3 File Name Error !!!", MsgBoxStyle.Exclamation, Me.Text)
                    Accept.Enabled = False
                End If
            End If
            '
        End Using
        '
    End Sub
    '
    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        '
        GenDataGrid.SendToClipboard(FldGrd)
        '
    End Sub
    '
    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        '
        GenDataGrid.SendToExcel(FldGrd, True)
        '
    End Sub
    '
    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrBro.Click
        '
        SupExtDataGrid.SendToBrowser(FldGrd)
        '
    End Sub
    '
    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        '
        GenDataGrid.SendToFile(FldGrd)
        '
    End Sub
    '
    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        '
        SupExtDataGrid.SendToTable(FldGrd)
        '
    End Sub
    '
    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        '
        GenDataGrid.SendToWord(FldGrd, True)
        '
    End Sub
    '
End Class
