' Builds an export of the boreholes found in the current drawing, either to a running Excel
' instance or to a pair of CSV, HTML or XML files. On load the form fills the borehole list from
' `GeoBoreSupport.CoresInDrawing`, and `IsInit` holds back the field scan until every borehole is
' selected. After that, each change to the borehole selection rescans the selected boreholes for
' header keys and data columns and offers them as choosable fields. Accept builds two `DataTable`s
' from this: `Header` has one row per borehole with its insertion point and chosen header values,
' and `Boreholes` has one row per data row, linked by `BorNam`. Output options are read from and
' written back to the registry under `ObjKey`.
Imports System.Windows.Forms
Imports System.Data
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
''' <summary>
''' GeoBoreExport form
''' </summary>
Public Class GeoBoreExport
    '
    ' ---------------------------------------------------------------------------------------------------
    ' Private Variables
    ' ---------------------------------------------------------------------------------------------------
    '
    Dim IsInit As Boolean = True            ' Initializing Form Flag
    ''' <summary>
    ''' Uppercased header keys gathered from the scanned boreholes, each kept once, in first-seen
    ''' order; the list is only ever added to, so deselecting a borehole leaves its keys here.
    ''' </summary>
    Dim HdrFld As New List(Of String)       ' List of All Fields in Header
    ''' <summary>
    ''' Uppercased data column names gathered the same way as `HdrFld`, for the hole field list.
    ''' </summary>
    Dim HolFld As New List(Of String)       ' List of All Fields in Holes
    ''' <summary>
    ''' Used both as the registry key for saved options and as the help topic.
    ''' </summary>
    Dim ObjKey As String = "GeoBorExp"      ' Holds Key Name
    ''' <summary>
    ''' Maps each borehole name shown in `CorLst` to the `ObjectId` of its block reference; filled
    ''' once on Load.
    ''' </summary>
    Dim WrkDic As Dictionary(Of String, ObjectID)  ' Holds Work Dictionary of Holes
    '
    ' --------------------------------------------------------------------------------
    ' Subroutine to Accept the Form Parameters
    ' --------------------------------------------------------------------------------
    '
    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click
        ' With no borehole selected, the form shows a message and stays open.
        If CorLst.SelectedItems.Count > 0 Then
            '
            ' Make Up Header Data Table
            '
            Dim Header As New DataTable
            Header.TableName = "Header"
            ' `BorNam`, `BorNor`, `BorEas` and `BorElv` always come first, followed by the chosen
            ' header fields in their current list order.
            Header.Columns.Add("BorNam", GetType(String))
            Header.Columns.Add("BorNor", GetType(String))
            Header.Columns.Add("BorEas", GetType(String))
            Header.Columns.Add("BorElv", GetType(String))
            '
            ' Loop for Each Selected Header Field
            '
            For Each HdrStr As String In HdrLst.SelectedItems
                ' `SelectedItems` returns items in list order, so the up and down buttons set the
                ' column order of the export.
                Dim HdrHdr As String = HdrStr
                Header.Columns.Add(HdrHdr, GetType(String))
            Next
            '
            ' Make up Holes Data Table
            '
            Dim Boreholes As New DataTable
            Boreholes.TableName = "Boreholes"
            ' `BorNam` is the only fixed column here and links each data row to its header row.
            Boreholes.Columns.Add("BorNam", GetType(String))
            '
            ' Loop for Each Selected Hole Field
            '
            For Each HolStr As String In HolLst.SelectedItems
                Dim HolHdr As String = HolStr
                Boreholes.Columns.Add(HolHdr, GetType(String))
            Next
            '
            ' Loop for Each Selected Core
            '
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", CorLst.SelectedItems.Count)
            ' Object reads through `GetObject` need an open transaction; it is committed after
            ' every selected borehole has been read.
            Using ExpTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' Walking `Items` by index and testing `GetSelected` keeps the rows in the sorted list
            ' order.
            For Cnt As Integer = 0 To CorLst.Items.Count - 1
                If CorLst.GetSelected(Cnt) Then
                    Dim BorNam As String = CorLst.Items(Cnt)
                    ' The list text is used as the key, so each listed name must still exist in
                    ' `WrkDic`.
                    Dim BorItm As ObjectID = WrkDic(BorNam)
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing Borehole [" & BorNam & "]" & StrDup(10, " "), False)
                    Dim BorSym As BlockReference = BorItm.GetObject(OpenMode.ForRead)
                    Dim BorXdt As ResultBuffer = BorSym.GetXDataForApplication(GeoBoreSupport.GeoDatNam)
                    '
                    ' Fetch the Header and Data Tables for this Borehole
                    '
                    Dim BorHdr As Dictionary(Of String, String) = GeoBoreSupport.GetBoreHead(WrkDic(BorNam))
                    Dim BorDat As DataTable = GeoBoreSupport.GetBoreData(WrkDic(BorNam))
                    '
                    ' Make up Header Row
                    '
                    Dim BorEle As Double = BorSym.Position.Z
                    Dim HdrRow As DataRow = Header.Rows.Add()
                    HdrRow("BorNam") = BorNam
                    ' The insertion point is written as text, with Y as northing, X as easting and
                    ' Z as elevation; for example a block at (1000, 2500, 12.5) gives `BorNor`
                    ' "2500", `BorEas` "1000" and `BorElv` "12.5".
                    HdrRow("BorNor") = BorSym.Position.Y.ToString
                    HdrRow("BorEas") = BorSym.Position.X.ToString
                    HdrRow("BorElv") = BorSym.Position.Z.ToString
                    '
                    ' Fill Remaining Header Fields
                    '
                    Dim HdrDic As Dictionary(Of String, String) = GeoBoreSupport.GetBoreHead(WrkDic(BorNam))
                    ' Only keys that match a table column are copied, with case ignored, so header
                    ' values the user did not choose are dropped. Chosen fields that this borehole
                    ' lacks stay empty.
                    For Each BorKvp As KeyValuePair(Of String, String) In HdrDic
                        '
                        ' Does this Column Name Exist in this Table
                        '
                        Dim ColExi As Boolean = False
                        For Each CurCol As System.Data.DataColumn In Header.Columns
                            If CurCol.ColumnName.ToUpper = BorKvp.Key.ToUpper Then
                                ColExi = True
                                Exit For
                            End If
                        Next
                        If ColExi Then HdrRow(BorKvp.Key) = HdrDic(BorKvp.Key)
                    Next
                    '
                    ' Loop for Each Data Row
                    '
                    For DatIdx As Integer = 0 To BorDat.Rows.Count - 1
                        '
                        ' Make up Data Row
                        '
                        Dim DatRow As DataRow = Boreholes.Rows.Add()
                        DatRow("BorNam") = BorNam
                        For Each CurCol As System.Data.DataColumn In BorDat.Columns
                            ' The export columns were built from uppercased names while the
                            ' borehole data may use other casing; this depends on
                            ' `DataColumnCollection` name lookups ignoring case.
                            If Boreholes.Columns.Contains(CurCol.ColumnName) Then
                                '
                                ' Write this Column
                                '
                                DatRow(CurCol.ColumnName) = BorDat.Rows(DatIdx)(CurCol.ColumnName).ToString
                            End If
                        Next
                    Next
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                End If
            Next
                ExpTrn.Commit()
            End Using
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            If OptExl.Checked Then
                ' Late-bound COM object; every member call on it below is resolved at run time.
                Dim ExcApp As Object
                Try
                    ' Attaches to an Excel instance that is already running. If none is running
                    ' this throws, and the catch reports the error.
                    ExcApp = GetObject(, "Excel.Application")
                    ' The new sheet is added to the active workbook and named after the table, so
                    ' the two sheets are called "Header" and "Boreholes".
                    ExcApp.Worksheets.Add().Name = Header.TableName
                    ExcApp.Worksheets(Header.TableName).Activate()
                    ' The table is put on the clipboard and then pasted into the active sheet; the
                    ' paste leaves the pasted range selected, so `AutoFit` sizes just those
                    ' columns.
                    DotNetSupp.GenDataTable.SaveClip(Header)
                    ExcApp.ActiveSheet.Paste()
                    ExcApp.Selection.Columns.AutoFit()
                    '
                    ExcApp.Worksheets.Add().Name = Boreholes.TableName
                    ExcApp.Worksheets(Boreholes.TableName).Activate()
                    DotNetSupp.GenDataTable.SaveClip(Boreholes)
                    ExcApp.ActiveSheet.Paste()
                    ExcApp.Selection.Columns.AutoFit()
                    '
                Catch ex As Exception
                    ' Any failure in either sheet gives the same single message, and the form
                    ' still closes afterwards.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Creating or Populating Sheets", True)
                Finally
                    ExcApp = Nothing
                End Try
            Else
                ' Index 0 is CSV, 1 is HTML and 2 is XML; any other index writes nothing. The
                ' fixed file names are appended directly to `FolVal.Text`, which `FolSel_Click`
                ' ends with a backslash.
                Select Case FmtLst.SelectedIndex
                    Case 0
                        DotNetSupp.GenDataTable.SaveCSV(Header, FolVal.Text & "header.csv")
                        DotNetSupp.GenDataTable.SaveCSV(Boreholes, FolVal.Text & "borehole.csv")
                    Case 1
                        DotNetSupp.GenDataTable.SaveHTML(Header, FolVal.Text & "header.htm")
                        DotNetSupp.GenDataTable.SaveHTML(Boreholes, FolVal.Text & "borehole.htm")
                    Case 2
                        DotNetSupp.GenDataTable.SaveXML(Header, FolVal.Text & "header.xml")
                        DotNetSupp.GenDataTable.SaveXML(Boreholes, FolVal.Text & "borehole.xml")
                End Select
            End If
            '
            ' Wind up the Form
            '
            Me.Close()
        Else
            MsgBox("Nothing to Do!", vbExclamation, Me.Text)
        End If
    End Sub
    '
    ' --------------------------------------------------------------------------------
    ' Subroutine to Cancel the Form Parameters
    ' --------------------------------------------------------------------------------
    '
    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        '
        ' Wind up the Form
        ' 
        Me.Close()
    End Sub
    '
    ' --------------------------------------------------------------------------------
    ' Subroutine to Process when the Borehole Selection has Changed
    ' --------------------------------------------------------------------------------
    '
    Private Sub CorLst_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CorLst.SelectedIndexChanged
        ' Skipped while Load is still selecting items; Load calls this once itself after clearing
        ' `IsInit`.
        If Not IsInit Then
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating: ", CorLst.SelectedItems.Count)
            ' Every selected borehole is read again on each change, but keys are only added when
            ' not already in `HdrFld` or `HolFld`, so repeated scans add no duplicates.
            For Cnt As Integer = 0 To CorLst.Items.Count - 1
                If CorLst.GetSelected(Cnt) Then
                    Dim BorNam As String = CorLst.Items(Cnt)
                    '
                    ' Get List of Borehole Headers
                    '
                    Dim BorHdr As Dictionary(Of String, String) = GeoBoreSupport.GetBoreHead(WrkDic(BorNam))
                    For Each BorKvp As KeyValuePair(Of String, String) In BorHdr
                        Dim BorHdx As String = BorKvp.Key.ToUpper
                        If Not HdrFld.Contains(BorHdx) Then
                            HdrFld.Add(BorHdx)
                        End If
                    Next
                    '
                    ' Get List of Borehole Fields
                    '
                    Dim BorDat As DataTable = GeoBoreSupport.GetBoreData(WrkDic(BorNam))
                    For Each BorCol As System.Data.DataColumn In BorDat.Columns
                        Dim BorHdx As String = BorCol.ColumnName.ToUpper
                        If Not HolFld.Contains(BorHdx) Then
                            HolFld.Add(BorHdx)
                        End If
                    Next
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                End If
            Next
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            '
            ' Update List of Holes Header Fields
            '
            HdrLst.Items.Clear()
            ' Rebuilding the list drops any reordering the user made, and the call below then
            ' selects every field again.
            HdrLst.Items.AddRange(HdrFld.ToArray())
            HdrAll_Click(Nothing, Nothing)
            '
            ' Update List of Holes Fields
            '
            HolLst.Items.Clear()
            HolLst.Items.AddRange(HolFld.ToArray())
            HolAll_Click(Nothing, Nothing)
            '
        End If
    End Sub
    '
    ' --------------------------------------------------------------------------------
    ' Subroutine to Select a Folder for Export
    ' --------------------------------------------------------------------------------
    '
    Private Sub FolSel_Click(sender As System.Object, e As System.EventArgs) Handles FolSel.Click
        ' The dialog is disposed when the `Using` block ends, whatever the result.
        Using BrwFlr As FolderBrowserDialog = New FolderBrowserDialog()
            BrwFlr.Description = "Select Folder"
            BrwFlr.ShowNewFolderButton = False
            If FolVal.Text.Length > 0 Then BrwFlr.SelectedPath = FolVal.Text
            Dim FlrRes As DialogResult = BrwFlr.ShowDialog()
            If FlrRes = System.Windows.Forms.DialogResult.OK Then
                FolVal.Text = BrwFlr.SelectedPath
                ' A trailing backslash lets the export file names be joined directly onto the
                ' folder text.
                If Not FolVal.Text.EndsWith("\") Then FolVal.Text &= "\"
            End If
        End Using
    End Sub
    '
    ' --------------------------------------------------------------------------------
    ' Subroutine to Select All Header Fields
    ' --------------------------------------------------------------------------------
    '
    Private Sub HdrAll_Click(sender As Object, e As EventArgs) Handles HdrAll.Click
        For Cnt As Integer = 0 To HdrLst.Items.Count - 1
            HdrLst.SetSelected(Cnt, True)
        Next
    End Sub
    '
    ' --------------------------------------------------------------------------------
    ' Subroutine to Move Header Field Down in Order 
    ' --------------------------------------------------------------------------------
    '
    Private Sub HdrDnn_Click(sender As Object, e As EventArgs) Handles HdrDnn.Click
        ' The selection must have an item below it. With several fields selected, `SelectedIndex`
        ' is the first one.
        If HdrLst.SelectedIndex >= 0 AndAlso HdrLst.SelectedIndex < HdrLst.Items.Count - 1 Then
            ' A copy of the field below is inserted above the selection and the entry after the
            ' selection is then removed. For example, with the field at index 2 selected, the old
            ' field 3 ends up at index 2. The removal is indexed from `SelectedIndex` after the
            ' insert.
            HdrLst.Items.Insert(HdrLst.SelectedIndex, HdrLst.Items(HdrLst.SelectedIndex + 1))
            HdrLst.Items.RemoveAt(HdrLst.SelectedIndex + 1)
        End If
    End Sub
    '
    ' --------------------------------------------------------------------------------
    ' Subroutine to Clear All Header Field
    ' --------------------------------------------------------------------------------
    '
    Private Sub HdrNon_Click(sender As Object, e As EventArgs) Handles HdrNon.Click
        For Cnt As Integer = 0 To HdrLst.Items.Count - 1
            HdrLst.SetSelected(Cnt, False)
        Next
    End Sub
    '
    ' --------------------------------------------------------------------------------
    ' Subroutine to Move Header Field UP in Order 
    ' --------------------------------------------------------------------------------
    '
    Private Sub HdrUpp_Click(sender As Object, e As EventArgs) Handles HdrUpp.Click
        ' The selection must have an item above it. For example, with index 2 selected, a copy of
        ' field 1 is inserted at 3, then field 1 is removed, so the selected field moves to index
        ' 1.
        If HdrLst.SelectedIndex > 0 Then
            HdrLst.Items.Insert(HdrLst.SelectedIndex + 1, HdrLst.Items(HdrLst.SelectedIndex - 1))
            HdrLst.Items.RemoveAt(HdrLst.SelectedIndex - 1)
        End If
    End Sub
    '
    ' --------------------------------------------------------------------------------
    ' Subroutine to Select All Holes Field
    ' --------------------------------------------------------------------------------
    '
    Private Sub HolAll_Click(sender As Object, e As EventArgs) Handles HolAll.Click
        For Cnt As Integer = 0 To HolLst.Items.Count - 1
            HolLst.SetSelected(Cnt, True)
        Next
    End Sub
    '
    ' --------------------------------------------------------------------------------
    ' Subroutine to Move Hole Field Down in Order 
    ' --------------------------------------------------------------------------------
    '
    Private Sub HolDnn_Click(sender As Object, e As EventArgs) Handles HolDnn.Click
        ' Same swap as `HdrDnn_Click`, applied to the hole field list.
        If HolLst.SelectedIndex >= 0 AndAlso HolLst.SelectedIndex < HolLst.Items.Count - 1 Then
            HolLst.Items.Insert(HolLst.SelectedIndex, HolLst.Items(HolLst.SelectedIndex + 1))
            HolLst.Items.RemoveAt(HolLst.SelectedIndex + 1)
        End If
    End Sub
    '
    ' --------------------------------------------------------------------------------
    ' Subroutine to Clear All Holes Field
    ' --------------------------------------------------------------------------------
    '
    Private Sub HolNon_Click(sender As Object, e As EventArgs) Handles HolNon.Click
        For Cnt As Integer = 0 To HolLst.Items.Count - 1
            HolLst.SetSelected(Cnt, False)
        Next
    End Sub
    '
    ' --------------------------------------------------------------------------------
    ' Subroutine to Move Hole Field UP in Order 
    ' --------------------------------------------------------------------------------
    '
    Private Sub HolUpp_Click(sender As Object, e As EventArgs) Handles HolUpp.Click
        ' Same swap as `HdrUpp_Click`, applied to the hole field list.
        If HolLst.SelectedIndex > 0 Then
            HolLst.Items.Insert(HolLst.SelectedIndex + 1, HolLst.Items(HolLst.SelectedIndex - 1))
            HolLst.Items.RemoveAt(HolLst.SelectedIndex - 1)
        End If
    End Sub
    '
    ' --------------------------------------------------------------------------------
    ' Subroutine to Clean up when the Form Closes
    ' --------------------------------------------------------------------------------
    '
    Private Sub MainForm_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '
        ' Save Current Settings
        '
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "OptExl", OptExl.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "OptFil", OptFil.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "FmtLst", FmtLst.SelectedIndex)
    End Sub
    '
    ' --------------------------------------------------------------------------------
    ' Subroutine to Initialize Form
    ' --------------------------------------------------------------------------------
    '
    Private Sub MainForm_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        '
        ' Set Form to Dark Theme if Appropriate ...
        '
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then
            ' Theme is applied before anything else on the form is set up.
            DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If
        '
        ' Prefix the Title outside the Debugger
        '
        If Not Debugger.IsAttached Then
            Me.Text = "MapWorks" & " " & Me.Text
        End If
        '
        ' Load & Initialize Previous Settings
        '
        OptExl.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "OptExl", True)
        OptFil.Checked = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "OptFil", False)
        FmtLst.SelectedIndex = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "FmtLst", 0)
        '
        ' Fetch List of Holes in Drawing
        '
        Dim GeoTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        Try
            WrkDic = GeoBoreSupport.CoresInDrawing()
            If WrkDic.Count > 0 Then
                For Each cKvp As KeyValuePair(Of String, ObjectID) In WrkDic
                    CorLst.Items.Add(cKvp.Key)
                Next
                ' Setting `Sorted` after the items are added sorts the names already in the list.
                CorLst.Sorted = True
            End If
            GeoTrn.Commit()
        Finally
            If GeoTrn IsNot Nothing Then GeoTrn.Dispose()
        End Try
        '
        ' Select All Holes in Drawing
        '
        SelAll_Click(Nothing, Nothing)
        '
        ' Set File Prefix
        '
        FolVal.Text = SupExtEditor.Prefix(SupExtEditor.ActEdt)
        ' Clearing the flag before the direct call below lets one full scan fill the field lists
        ' for all the boreholes.
        IsInit = False
        '
        CorLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    '
    ' --------------------------------------------------------------------------------
    ' Subroutine to Process Export Type
    ' --------------------------------------------------------------------------------
    '
    Private Sub OptFil_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles OptFil.CheckedChanged
        ' The folder and format controls only apply to file export, so they follow this option.
        FolLbl.Enabled = OptFil.Checked
        FolSel.Enabled = OptFil.Checked
        FmtLbl.Enabled = OptFil.Checked
        FmtLst.Enabled = OptFil.Checked
    End Sub
    '
    ' --------------------------------------------------------------------------------
    ' Subroutine to Select All Holes
    ' --------------------------------------------------------------------------------
    '
    Private Sub SelAll_Click(sender As Object, e As EventArgs) Handles SelAll.Click
        For Cnt As Integer = 0 To CorLst.Items.Count - 1
            CorLst.SetSelected(Cnt, True)
        Next
    End Sub
    '
    ' --------------------------------------------------------------------------------
    ' Subroutine to Un-Select All Holes
    ' --------------------------------------------------------------------------------
    '
    Private Sub SelNon_Click(sender As Object, e As EventArgs) Handles SelNon.Click
        For Cnt As Integer = 0 To CorLst.Items.Count - 1
            CorLst.SetSelected(Cnt, False)
        Next
    End Sub
    '
    ' --------------------------------------------------------------------------------
    ' Subroutine to Select Boreholes from Drawing
    ' --------------------------------------------------------------------------------
    '
    Private Sub SelDwg_Click(sender As Object, e As EventArgs) Handles SelDwg.Click
        '
        ' Hide Form pending Input
        '
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        '
        ' Set Filter for Boreholes
        '
        Dim SelFlt As SelectionFilter
        Dim SelTyp As New List(Of TypedValue)
        '
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Boreholes Process ...", True)
        ' DXF code 0 limits the pick to block references, and code 1001 limits it to those
        ' carrying extended data for this application.
        SelTyp.Add(New TypedValue(0, "INSERT"))
        SelTyp.Add(New TypedValue(1001, GeoBoreSupport.GeoDatNam))
        SelFlt = New SelectionFilter(SelTyp.ToArray)
        '
        ' Perform the Selection
        '
        Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFlt)
        ' If the pick is cancelled, the list selection is left unchanged and the form is shown
        ' again.
        If SelRes.Status = PromptStatus.OK Then
            '
            ' Put the Objects into a List
            '
            Dim ObjIds As New List(Of ObjectID)(SelRes.Value.GetObjectIds)
            Dim DwgTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Try
                For Each ObjNxt As ObjectID In ObjIds
                    Dim ObjSht As BlockReference = ObjNxt.GetObject(OpenMode.ForRead)
                    ' Entry 0 of the extended data is the application name, so entry 1 holds the
                    ' text from which the borehole name is taken.
                    Dim ObjXdt() As TypedValue = ObjSht.GetXDataForApplication(GeoBoreSupport.GeoDatNam).AsArray
                    ' This local `ObjKey` hides the form's `ObjKey` field inside the loop. The
                    ' borehole name is the part after the last "¦".
                    Dim ObjKey As String = DotNetSupp.GenStrings.SplitLast(ObjXdt(1).Value.ToString, "¦")
                    For Cnt As Integer = 0 To CorLst.Items.Count - 1
                        ' A list entry matches only if it equals the uppercased name. Matches are
                        ' added to the current selection, and each one raises a field rescan.
                        If CorLst.Items(Cnt) = ObjKey.ToUpper Then
                            CorLst.SetSelected(Cnt, True)
                        End If
                    Next
                Next
                DwgTrn.Commit()
            Finally
                If DwgTrn IsNot Nothing Then DwgTrn.Dispose()
            End Try
        End If
        ' The form is shown again whether or not the pick succeeded.
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub
    '
    ' --------------------------------------------------------------------------------
    ' Subroutine to Show Help Notes
    ' --------------------------------------------------------------------------------
    '
    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        ' Help is looked up by the same key used for the saved options.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
End Class
