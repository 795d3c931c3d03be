' A form that exports the drawing's parcels to a polygon shapefile. When it is shown, it reads
' every parcel inside a transaction, caches each parcel's info by name in DatDic and fills the
' field grid. The grid gets the built-in parcel attributes, then one row per extended-data key
' found, with column sizes widened to fit the longest values seen. The user chooses parcels,
' fields and an output path. Accept then builds the shapefile fields from the checked grid rows
' and writes one polygon ring plus one attribute row per selected parcel, using the cached info.
Option Strict Off


Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime


Public Class ParShapeWrite
    '
    '  Module level declarations
    '
    Private ObjKey As String = "ParShpWrt"
    ''' <summary>
    ''' Grows to the union of the geometric extents of every parcel read in MainForm_Shown.
    ''' </summary>
    Private OvrExt As Extents3d
    ''' <summary>
    ''' Parcel info keyed by parcel name, filled once in MainForm_Shown; Accept_Click relies on the
    ''' list box entries being these same names.
    ''' </summary>
    Private DatDic As New Dictionary(Of String, Parcels.ParcelInfo)
    '
    '  Execute Command Button
    '
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        Dim FilNam, OutNam, IdxNam As String
        Dim CalLen, CalDec As Integer

        Dim RowIdx As Integer

        If OutFil.Text.Length > 0 Then
            If ParLst.SelectedItems.Count > 0 Then
                ' The transaction stays open around the whole write so the cached parcel objects
                ' can be read, and is committed only after the shapefile is disposed.
                Using AcTrans As Transaction = ActDbs().TransactionManager.StartTransaction()
                    Using OutSft As New ShapeFile
                        '
                        Dim FldCrs As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                        '
                        '  initialize new shapefile
                        '
                        OutSft.Create(OutFil.Text, ShapeSupport.ShapeType.Polygon)
                        '
                        '  add the fields
                        '
                        For RowIdx = 0 To FldGrd.RowCount - 1
                            ' Only rows whose include checkbox is ticked become shapefile fields.
                            If FldGrd("FldInc", RowIdx).Value = True Then
                                OutNam = FldGrd("FldHdr", RowIdx).Value.ToString     'header name
                                IdxNam = FldGrd("FldNam", RowIdx).Value.ToString     'field name
                                ' Only the first letter of the type name is passed: Character,
                                ' Floating, Logical and Numeric become C, F, L and N, the dBase
                                ' field type codes.
                                FilNam = FldGrd("FldTyp", RowIdx).Value.ToString.Substring(0, 1)
                                CalLen = CInt(FldGrd("FldLen", RowIdx).Value)
                                CalDec = CInt(FldGrd("FldDec", RowIdx).Value)
                                OutSft.AddField(IdxNam, FilNam, CalLen, CalDec)
                                ' Maps the upper-cased header to the field name so row values can
                                ' be routed to their column; a repeated header would throw on Add.
                                FldCrs.Add(OutNam.ToUpper, IdxNam)
                            End If
                        Next
                        '
                        '  write the data
                        '
                        ProgressInit(ActEdt(), "Processing:", ParLst.SelectedItems.Count)
                        ' Each selected name must already be a key in DatDic, because DatDic.Item
                        ' throws for a missing key.
                        For Each CurKey As String In ParLst.SelectedItems
                            Dim PlnInf As Parcels.ParcelInfo = DatDic.Item(CurKey)
                            Dim SegShp As List(Of Point3d) = DeCurved(PlnInf.PlnObj)
                            ' The point list is wrapped as a one-part list because WritePoints
                            ' takes a list of parts.
                            Dim SegLst As List(Of List(Of Point3d)) = New List(Of List(Of Point3d))({SegShp})
                            OutSft.WritePoints(SegLst)
                            Dim RowDat As New Dictionary(Of String, String)
                            ' Each built-in attribute is added only when the correspondence map
                            ' has that key, so unchecked fields produce no entry in the row.
                            If FldCrs.ContainsKey("ParNam") Then RowDat.Add(FldCrs.Item("ParNam"), PlnInf.ParNam)
                            If FldCrs.ContainsKey("DesVal") Then RowDat.Add(FldCrs.Item("DesVal"), PlnInf.DesVal)
                            If FldCrs.ContainsKey("AreVal") Then RowDat.Add(FldCrs.Item("AreVal"), PlnInf.AreVal.ToString)
                            If FldCrs.ContainsKey("SitNam") Then RowDat.Add(FldCrs.Item("SitNam"), PlnInf.SitNam)
                            If FldCrs.ContainsKey("PerVal") Then RowDat.Add(FldCrs.Item("PerVal"), PlnInf.PerVal.ToString)
                            If FldCrs.ContainsKey("ClkWis") Then RowDat.Add(FldCrs.Item("ClkWis"), PlnInf.ClkWis.ToString)
                            If FldCrs.ContainsKey("CenPnt") Then RowDat.Add(FldCrs.Item("CenPnt"), ToStringXYZ(PlnInf.CenPnt, ""))
                            If FldCrs.ContainsKey("ObjOid") Then RowDat.Add(FldCrs.Item("ObjOid"), AsString(PlnInf.ObjOid))
                            If FldCrs.ContainsKey("ObjCnt") Then RowDat.Add(FldCrs.Item("ObjCnt"), PlnInf.PlnObj.NumberOfVertices.ToString)
                            ' Extended-data values are matched by upper-cased key against the same
                            ' map; keys with no checked field are skipped.
                            If PlnInf.ExtDat.Count > 0 Then
                                With PlnInf.ExtDat
                                    For Each CurExt As KeyValuePair(Of String, String) In PlnInf.ExtDat
                                        If FldCrs.ContainsKey(CurExt.Key.ToUpper) Then
                                            RowDat.Add(FldCrs.Item(CurExt.Key.ToUpper), CurExt.Value)
                                        End If
                                    Next
                                End With
                            End If
                            OutSft.WriteData(RowDat)
                            ' The polyline is disposed once it has been written, so DatDic entries
                            ' cannot be exported a second time; the form closes afterward.
                            PlnInf.PlnObj.Dispose()
                            ProgressBump(ActEdt())
                        Next
                        ProgressStop(ActEdt())
                    End Using
                    AcTrans.Commit()
                End Using
                Me.Close()
            Else
                MsgBox("No Parcels Selected", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
            End If
        Else
            MsgBox("No Output File Specified", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
        End If
    End Sub
    '
    '  Cancel command Button
    '
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    '
    '  End Editing Grid
    '
    Private Sub FldGrd_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles FldGrd.CellEndEdit
        ' Field names are limited to 10 characters, the dBase field-name limit, so any longer
        ' edited name is cut down with RightChars.
        Dim StrTmp As String = FldGrd("FldNam", e.RowIndex).Value.ToString
        If StrTmp.Length > 10 Then FldGrd("FldNam", e.RowIndex).Value = DotNetSupp.GenStrings.RightChars(StrTmp, 10, "")
    End Sub
    '
    '  Closing form
    '
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    End Sub
    '
    '  Loading form
    '
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If DarkTheme(ActEdt()) Then
            DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If

        ' Outside a debugger the title gets the product prefix; under a debugger a default output
        ' path is preset instead.
        If Not Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text

        If Debugger.IsAttached Then OutFil.Text = "D:\TEMP\TEST.SHP"

    End Sub
    '
    '  Listing form
    '
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        '
        Using AcTrans As Transaction = ActDbs().TransactionManager.StartTransaction()
            '
            '  Get the Parcels List
            '
            Dim ParNams As List(Of String) = Parcels.List()
            ' If the drawing has no parcels, the grid and list stay empty and Accept is not
            ' enabled here.
            If ParNams.Count > 0 Then
                '
                Dim StrTim As Date = Now
                Me.Cursor = Cursors.WaitCursor
                ' DoEvents lets the wait cursor and the command-line echo appear before the long
                ' parse starts.
                DotNetSupp.GenSystem.DoEvents()
                '
                '  Start and tell the user what we are up to
                '
                EchoString(ActEdt(), "DS> Evaluating Parcels ... ", False)
                DotNetSupp.GenSystem.DoEvents()
                '
                '  Parcel Fields
                '
                With FldGrd
                    ' Row order matters: later code addresses these rows by index 0 to 8. Columns
                    ' 4 and 5 are length and decimals, and both start at 1 and 0.
                    .Rows.Add(True, "ParNam", "Parcel", "Character", 1, 0)
                    .Rows.Add(True, "DesVal", "Desc", "Character", 1, 0)
                    .Rows.Add(True, "AreVal", "Area", "Floating", 1, 0)
                    .Rows.Add(False, "SitNam", "Site", "Character", 1, 0)
                    .Rows.Add(False, "PerVal", "Perim", "Floating", 1, 0)
                    .Rows.Add(False, "ClkWis", "Clock", "Logical", 1, 0)
                    .Rows.Add(False, "CenPnt", "Center", "Character", 1, 0)
                    .Rows.Add(False, "ObjOid", "ObjectId", "Numeric", 1, 0)
                    .Rows.Add(False, "ObjCnt", "Segments", "Numeric", 1, 0)
                End With
                '
                '  Create initial Dictionary
                '
                Dim ExtDic As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
                '
                '  Parse the parcels
                '
                For Each ParNam As String In ParNams
                    ' Every parcel is read here and kept, so the export does not read the drawing
                    ' again.
                    Dim ParInf As Parcels.ParcelInfo = Parcels.GetData(ParNam, True)
                    '
                    '  Track the maximum field lengths
                    '
                    FldGrd(4, 0).Value = Math.Max(FldGrd(4, 0).Value, ParInf.ParNam.Length)
                    FldGrd(4, 1).Value = Math.Max(FldGrd(4, 1).Value, ParInf.DesVal.Length)
                    FldGrd(4, 2).Value = Math.Max(FldGrd(4, 2).Value, ParInf.AreVal.ToString.Length)
                    ' Decimal places for Area and Perim are tracked the same way. Row 5 (Clock,
                    ' Logical) keeps its initial length of 1.
                    FldGrd(5, 2).Value = Math.Max(FldGrd(5, 2).Value, DotNetSupp.GenStrings.DecLength(ParInf.AreVal.ToString))
                    FldGrd(4, 3).Value = Math.Max(FldGrd(4, 3).Value, ParInf.SitNam.Length)
                    FldGrd(4, 4).Value = Math.Max(FldGrd(4, 4).Value, ParInf.PerVal.ToString.Length)
                    FldGrd(5, 4).Value = Math.Max(FldGrd(5, 4).Value, DotNetSupp.GenStrings.DecLength(ParInf.PerVal.ToString))
                    FldGrd(4, 6).Value = Math.Max(FldGrd(4, 6).Value, ToStringXYZ(ParInf.CenPnt, "").Length)
                    FldGrd(4, 7).Value = Math.Max(FldGrd(4, 7).Value, AsString(ParInf.ObjOid).Length)
                    FldGrd(4, 8).Value = Math.Max(FldGrd(4, 8).Value, ParInf.PlnObj.NumberOfVertices.ToString.Length)
                    '
                    '  Collect the extended data values
                    '
                    If ParInf.ExtDat.Count > 0 Then
                        With ParInf.ExtDat
                            For Each CurDat As KeyValuePair(Of String, String) In ParInf.ExtDat
                                ' ExtDic ignores case, so the upper-cased lookup finds keys that
                                ' were stored in their original case.
                                If ExtDic.ContainsKey(CurDat.Key.ToUpper) Then
                                    Dim NewLst As List(Of String) = ExtDic.Item(CurDat.Key.ToUpper)
                                    NewLst.Add(CurDat.Value)
                                    ExtDic.Item(CurDat.Key.ToUpper) = NewLst
                                Else
                                    ' The first value seen for a key goes through ToList with a
                                    ' comma separator; later values are appended whole.
                                    ExtDic.Add(CurDat.Key, DotNetSupp.GenStrings.ToList(CurDat.Value, ","))
                                End If
                            Next
                        End With
                    End If
                    '
                    '  Add to extents
                    '
                    OvrExt.AddExtents(ParInf.PlnObj.GeometricExtents)
                    ' A duplicate parcel name would throw here, because Dictionary.Add rejects
                    ' existing keys.
                    DatDic.Add(ParNam, ParInf)
                Next
                '
                '  Create the Extended Data Records
                '
                If ExtDic.Count > 0 Then
                    ' FieldAnalyze derives type, length and decimals for each extended key from
                    ' all of its collected values.
                    Dim ExtFld As List(Of DotNetSupp.GenDataTable.DataField) = DotNetSupp.GenDataTable.FieldAnalyze(ExtDic)
                    For Each ExtDat As DotNetSupp.GenDataTable.DataField In ExtFld
                        ' Extended-data rows start unchecked. Their header is the field name with
                        ' "|" removed and upper-cased.
                        FldGrd.Rows.Add(False, ExtDat.FldNam, ExtDat.FldNam.Replace("|", "").ToUpper, DotNetSupp.GenDataTable.FieldName(ExtDat.FldTyp), ExtDat.FldLen, ExtDat.FldDec)
                    Next
                End If

                ' The list box holds the same names used as DatDic keys, which Accept_Click
                ' depends on.
                ParLst.Items.AddRange(ParNams.ToArray)

                ' Extended field names can exceed 10 characters, so they get the same truncation
                ' as hand edits.
                For RowIdx As Integer = 0 To FldGrd.RowCount - 1
                    Dim StrTmp As String = FldGrd("FldNam", RowIdx).Value.ToString
                    If StrTmp.Length > 10 Then FldGrd("FldNam", RowIdx).Value = DotNetSupp.GenStrings.RightChars(StrTmp, 10, "")
                Next

                FldGrd.CurrentCell = Nothing
                ' Raising the All button's click selects every parcel through ParAllNonClick.
                ParAll.PerformClick()         '  select all

                '
                '  Complete tell the user what we have done
                '
                EchoString(ActEdt(), "DS> Evaluating Parcels ... " & Now.Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                DotNetSupp.GenSystem.DoEvents()
                Me.Cursor = Cursors.Default
                DotNetSupp.GenSystem.DoEvents()
                '
                '  Now we can Execute
                '
                Accept.Enabled = True
            Else
                MsgBox("No Parcels Defined", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
            End If
            AcTrans.Commit()
        End Using
    End Sub
    '
    ' All/None Click
    '
    Private Sub ParAllNonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ParAll.Click, ParNon.Click
        For RowIdx As Integer = 0 To ParLst.Items.Count - 1
            ' Selected when the sender is the All button; the None button clears every item.
            ParLst.SetSelected(RowIdx, (sender Is ParAll))
        Next
    End Sub
    '
    ' Help handler
    '
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt(), ObjKey)
    End Sub
    '
    ' Select Output Shape File 
    '
    Private Sub ShpSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShpSel.Click
        Using SfD As New SaveFileDialog
            SfD.Filter = "ESRI Files (*.shp)|*.shp"
            SfD.Title = "Designate Shape File"
            If SfD.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Dim FilNam As String = IO.Path.GetFileNameWithoutExtension(SfD.FileName)
                ' Only base names of 8 characters or fewer are accepted, per the 8.3 naming rule.
                ' A longer name disables Accept and leaves OutFil unchanged.
                If FilNam.Length <= 8 Then
                    OutFil.Text = SfD.FileName
                    Accept.Enabled = True
                Else
                    MsgBox("8.3 File Name Error !!!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
                    Accept.Enabled = False
                End If
            End If
        End Using
    End Sub
    '
    '  Copy the data to the clipboard
    '
    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        ' The toolbar handlers pass the field grid to the matching export helpers.
        DotNetSupp.GenDataGrid.SendToClipboard(FldGrd)
    End Sub
    '
    '   Send to Excel
    '
    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        DotNetSupp.GenDataGrid.SendToExcel(FldGrd, True)
    End Sub
    '
    '  Show Browser
    '
    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrBro.Click
        SendToBrowser(FldGrd)
    End Sub
    '
    '   Send to File
    '
    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        DotNetSupp.GenDataGrid.SendToFile(FldGrd)
    End Sub
    '
    '    Send to Table
    '
    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        SendToTable(FldGrd)
    End Sub
    '
    '   Send to Word
    '
    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        DotNetSupp.GenDataGrid.SendToWord(FldGrd, True)
    End Sub
End Class
