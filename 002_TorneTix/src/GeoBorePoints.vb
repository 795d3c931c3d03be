' Dialog that turns borehole blocks in the drawing into AutoCAD points: either one point per
' strata class and chosen field, or one point per data row down the hole. On load, the borehole
' keys and their block ids are cached in WrkDic and listed in CorLst. Choosing boreholes, by the
' list buttons or by picking blocks, rebuilds FldLst from the union of column names in their data
' tables. Accept walks the selected boreholes inside a single transaction, reads each data table
' through GetBoreData, and places points at the block's X and Y with a computed Z, on layers named
' from the class or code. The three output options are restored from the registry under ObjKey on
' load and written back when the form closes.
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenStrings
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Linq
Imports AppSupport
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports TypEng = Autodesk.AutoCAD.EditorInput

Public Class GeoBorePoints

    ''' <summary>
    ''' Scratch value reused while grouping rows in Accept_Click. Because RowIndex is a structure, a
    ''' copy read from the dictionary must be written back after it is changed.
    ''' </summary>
    Dim TmpInd As RowIndex

    ''' <summary>
    ''' Inclusive row range in a borehole data table, from the first to the last row that carries a
    ''' given strata class.
    ''' </summary>
    Structure RowIndex
        Dim BegInd As Integer
        Dim EndInd As Integer
    End Structure

    ''' <summary>
    ''' Set while CorAll or CorNon select items in bulk, so that each SelectedIndexChanged event
    ''' skips FieldsUpdate; FieldsUpdate then runs once at the end.
    ''' </summary>
    Dim IsInit As Boolean = False
    ''' <summary>
    ''' Maps each borehole key to its block reference id and is filled once on load. Its keys are
    ''' the items of CorLst and are used to look up every selected borehole.
    ''' </summary>
    Dim WrkDic As Dictionary(Of String, ObjectId)
    ''' <summary>
    ''' Key shared by this form's registry settings and its help topic.
    ''' </summary>
    Dim ObjKey As String = "GeoBorPts"

    ''' <summary>
    ''' Builds the points for every selected borehole. Nothing happens when no borehole is selected.
    ''' The Nothing to Do message appears only when fields are required but none is chosen. After a
    ''' run that completes, the form closes.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If CorLst.SelectedItems.Count > 0 Then
            ' A field choice is needed only while FldLst is enabled, which OutputChanged turns off
            ' in separate points mode.
            If Not FldLst.Enabled Or FldLst.SelectedItems.Count > 0 Then
                '-------------------------------------------------------
                Dim ObjLst As New List(Of String)
                '-------------------------------------------------------
                ProgressInit(ActEdt, "Collecting: ", CorLst.SelectedItems.Count)
                ' All points of the run are created in this one transaction, which is committed
                ' after the last borehole. An exception before the commit leaves it uncommitted
                ' when Using disposes it, so the work done in it is rolled back.
                Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
                    '---------------------------------------------------
                    Dim BT As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                    '---------------------------------------------------
                    For Each ItemKey As String In CorLst.SelectedItems
                        '-----------------------------------------------
                        Dim CorObj As ObjectId = WrkDic(ItemKey)
                        Dim ResBuf As ResultBuffer
                        '-----------------------------------------------
                        EchoString(ActEdt, "DS> Processing Borehole [" + ItemKey + "]" + StrDup(10, " "), False)
                        '-----------------------------------------------
                        Dim CorBlk As BlockReference = CorObj.GetObject(OpenMode.ForRead)
                        '-----------------------------------------------
                        ResBuf = CorBlk.GetXDataForApplication(GeoDatNam)
                        '-----------------------------------------------
                        Dim CorHed As Generic.Dictionary(Of String, String) = GetBoreHead(WrkDic(ItemKey))
                        ' The data table drives both output modes, and its rows are used in table
                        ' order.
                        Dim CorDat As System.Data.DataTable = GetBoreData(WrkDic(ItemKey))
                        '-----------------------------------------------
                        If ConStr.Checked Then
                            '-------------------------------------------
                            'Check if the table contains the key column
                            If CorDat.Columns.Contains("Strata") Then
                                '---------------------------------------
                                'This collection will hold the indices
                                'of each group of values for each class
                                Dim ColCla As Generic.Dictionary(Of String, RowIndex)
                                '---------------------------------------
                                'This variable will hold the class
                                ' marked in that table row
                                Dim NamRow As String
                                '---------------------------------------
                                'Collect the row indices per each class
                                ColCla = New Dictionary(Of String, RowIndex)
                                ' Rows with an empty or invalid strata value are skipped. Each
                                ' class keeps its first and last row, so for Strata A, A, B, A
                                ' class A spans rows 0 to 3 and B spans 2 to 2. A range covers
                                ' every row between its ends, whatever their class.
                                For IndRow = 0 To CorDat.Rows.Count - 1
                                    '-------------------------------------
                                    'Get the key
                                    NamRow = ""
                                    ' A null strata cell leaves NamRow empty, so the row joins no
                                    ' class.
                                    If Not IsDBNull(CorDat.Rows(IndRow)("Strata")) Then
                                        NamRow = CorDat.Rows(IndRow)("Strata")
                                    End If
                                    '-------------------------------------
                                    If IsValid(NamRow) Then
                                        If Not ColCla.ContainsKey(NamRow) Then
                                            ' First time this class is seen, so its range starts
                                            ' and ends at this row.
                                            TmpInd.BegInd = IndRow
                                            TmpInd.EndInd = IndRow
                                            ColCla.Add(NamRow, TmpInd)
                                        Else
                                            ' The dictionary returns a copy of the structure, so
                                            ' the end index is changed on the copy and stored
                                            ' back. Without the write-back the range would stay at
                                            ' its first row.
                                            TmpInd = ColCla(NamRow)
                                            TmpInd.EndInd = IndRow
                                            ColCla(NamRow) = TmpInd
                                        End If
                                    End If
                                Next
                                '---------------------------------------
                                For Each ItemFld As String In FldLst.SelectedItems
                                    '-----------------------------------
                                    For Each ItemPar As KeyValuePair(Of String, RowIndex) In ColCla
                                        '-------------------------------
                                        Dim GetVal As Double = 0
                                        ' Set only when a value was produced; otherwise no layer
                                        ' or point is made for this class and field.
                                        Dim IsDone As Boolean = False
                                        '-------------------------------
                                        Select Case ItemFld
                                            '---------------------------
                                            Case "Thick"
                                                ' The thickness of a class is the plain sum over its
                                                ' range, for example 1.5 and 2.0 give 3.5. Every row
                                                ' in the range goes through CDbl, so a cell that
                                                ' cannot convert raises an exception and ends the
                                                ' run.
                                                For IndRow = ItemPar.Value.BegInd To ItemPar.Value.EndInd
                                                    '-------------------
                                                    GetVal += CDbl(CorDat.Rows(IndRow)(ItemFld))
                                                Next
                                                IsDone = True
                                            '---------------------------
                                            Case "Elevation"
                                                ' Starts high so the first row always replaces it.
                                                ' The result is the lowest elevation in the range,
                                                ' for example 12.4, 10.1 and 8.7 give 8.7.
                                                GetVal = Double.MaxValue
                                                For IndRow = ItemPar.Value.BegInd To ItemPar.Value.EndInd
                                                    '-------------------
                                                    GetVal = Math.Min(GetVal, CDbl(CorDat.Rows(IndRow)(ItemFld)))
                                                Next
                                                ' A range always holds at least one row, so this
                                                ' case always produces a value.
                                                IsDone = True
                                            '---------------------------
                                            Case Else
                                                ' Any other field becomes a thickness-weighted mean
                                                ' over the rows whose cell is numeric. Rows with a
                                                ' non-numeric cell add neither weight nor value.
                                                Dim Thick As Double
                                                Dim Total As Double
                                                Dim Summa As Double
                                                '-------------------
                                                Thick = 0
                                                Total = 0
                                                Summa = 0
                                                '-------------------
                                                For IndRow = ItemPar.Value.BegInd To ItemPar.Value.EndInd
                                                    '-------------------
                                                    If IsNumeric(CorDat.Rows(IndRow)(ItemFld)) Then
                                                        '-----------------
                                                        Thick = CDbl(CorDat.Rows(IndRow)("Thick"))
                                                        ' Example: thickness 2 with value 10 and thickness 3
                                                        ' with value 20 give Summa 80 and Total 5, so the
                                                        ' mean is 16.
                                                        Summa += Thick * CDbl(CorDat.Rows(IndRow)(ItemFld))
                                                        ' Only rows that were added to Summa add to Total,
                                                        ' which keeps weights and values in step.
                                                        Total += Thick
                                                        '-----------------
                                                    End If
                                                    '-------------------
                                                Next
                                                '-------------------
                                                If Total > 0 Then
                                                    '---------------
                                                    GetVal = Summa / Total
                                                    ' With no numeric rows, or a total thickness not
                                                    ' above zero, the class is skipped for this field
                                                    ' and no division takes place.
                                                    IsDone = True
                                                    '---------------
                                                End If
                                                '-------------------
                                        End Select
                                        ' The layer name joins class and field, for example
                                        ' SAND_Thick. ObjLst records the layers already prepared
                                        ' in this run, so a layer is created or emptied only on
                                        ' its first use, and points placed on it earlier in the
                                        ' run stay.
                                        If IsDone Then
                                            '-----------------
                                            Dim LayNam As String
                                            '-----------------
                                            LayNam = ItemPar.Key + "_" + ItemFld
                                            '-----------------
                                            If Not ObjLst.Contains(LayNam) Then
                                                '-------------
                                                If Not LayerList(ActDbs, False).Contains(LayNam) Then
                                                    '---------
                                                    LayerAdd(ActDbs, LayNam, -1)
                                                    '---------
                                                Else
                                                    '---------
                                                    If DelOld.Checked Then
                                                        ' Existing layer content is cleared only when DelOld
                                                        ' is checked; otherwise the new points are added to
                                                        ' what the layer already holds.
                                                        LayerEmpty(ActDbs, LayNam)
                                                    End If
                                                    '---------
                                                End If
                                                '-------------
                                                ObjLst.Add(LayNam)
                                                '-------------
                                            End If
                                            '-----------------
                                            Dim PntPos As New Point3d(CorBlk.Position.X,
                                                                      CorBlk.Position.Y,
                                                                      GetVal)
                                            ' The point sits at the block's X and Y with the
                                            ' computed value as Z, so the thickness, lowest
                                            ' elevation or mean value becomes the point's height.
                                            Dim PntObj As ObjectId = AddPoint(BT, PntPos)
                                            ' LayerAdd is called again to get the layer id for the
                                            ' new point. The earlier call ran only for a layer not
                                            ' yet in the drawing.
                                            Dim DBPnt As DBPoint
                                            '-----------------
                                            DBPnt = PntObj.GetObject(OpenMode.ForWrite)
                                            '-----------------
                                            With DBPnt
                                                '-------------
                                                .LayerId = LayerAdd(ActDbs, LayNam, -1)
                                                '-------------
                                            End With
                                            '-----------------
                                        End If
                                        '-------------------------------
                                    Next
                                    '-----------------------------------
                                Next
                            Else
                                '---------------------------------------
                                EchoString(ActEdt, "DS> Borehole [" + ItemKey + "] contains no strata column!", True)
                                '---------------------------------------
                            End If
                            '-------------------------------------------
                        ElseIf SepPts.Checked Then
                            '-------------------------------------------
                            Dim BegElv As Double
                            '-------------------------------------------
                            BegElv = CorBlk.Position.Z
                            '-------------------------------------------
                            For IndRow = 0 To CorDat.Rows.Count - 1
                                '---------------------------------------
                                'Anticipate and save the right fields
                                Dim CodVal As String
                                ' One point is made per data row, starting at the block's Z and
                                ' stepping down by each row's thickness. For example, Z 100 with
                                ' thicknesses 2 and 3 gives points at 100 and 98, and the next
                                ' level would be 95.
                                Dim ThiVal As String
                                Dim DesVal As String
                                Dim ThiDou As Double
                                '---------------------------------------
                                CodVal = CorDat.Rows(IndRow)("Code")
                                ' Code, Thick and Description must all exist as columns. A missing
                                ' column, or a null cell converted to String, raises an exception
                                ' here.
                                ThiVal = CorDat.Rows(IndRow)("Thick")
                                DesVal = CorDat.Rows(IndRow)("Description")
                                '---------------------------------------
                                ThiDou = ToDouble(ThiVal)
                                '---------------------------------------
                                Dim LayNam As String
                                ' Layers in this mode are named from the row code, for example
                                ' CL_Points. They are not emptied, because this branch does not
                                ' consult ObjLst or DelOld.
                                Dim PntPos As Point3d
                                Dim PntObj As ObjectId
                                Dim DBPnt As DBPoint
                                '---------------------------------------
                                'Create the layer name
                                LayNam = CodVal + "_" + "Points"
                                '---------------------------------------
                                'And the point position
                                PntPos = New Point3d(CorBlk.Position.X,
                                                     CorBlk.Position.Y,
                                                     BegElv)
                                '---------------------------------------
                                PntObj = AddPoint(BT, PntPos)
                                ' Each point marks the top of its row's interval. BegElv is
                                ' lowered by the converted thickness only after the point is
                                ' placed.
                                DBPnt = PntObj.GetObject(OpenMode.ForWrite)
                                '---------------------------------------
                                With DBPnt
                                    '-----------------------------------
                                    .LayerId = LayerAdd(ActDbs, LayNam, -1)
                                    '-----------------------------------
                                End With
                                '---------------------------------------
                                BegElv -= ThiDou
                                '---------------------------------------
                            Next
                        End If
                        '-----------------------------------------------
                        ProgressBump(ActEdt)
                        '-----------------------------------------------
                    Next
                    '---------------------------------------------------
                    TR.Commit()
                    '---------------------------------------------------
                End Using
                '-------------------------------------------------------
                ProgressStop(ActEdt)
                '-------------------------------------------------------
                Me.Close()
                '-------------------------------------------------------
            Else
                '---------------------------------------------------
                MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Me.Text)
                '---------------------------------------------------
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closes without creating anything; the FormClosing handler still saves the options.
    ''' </summary>
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        '-------------------------------------------------------
        Me.Close()
        '-------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Selects every borehole, with IsInit suppressing the per-item refreshes so the field list is
    ''' rebuilt only once.
    ''' </summary>
    Private Sub CorAll_Click(sender As Object, e As EventArgs) Handles CorAll.Click
        '-------------------------------------------------------
        IsInit = True
        '-------------------------------------------------------
        For IndLst = 0 To CorLst.Items.Count - 1
            '---------------------------------------------------
            CorLst.SetSelected(IndLst, True)
            '---------------------------------------------------
        Next
        '-------------------------------------------------------
        FieldsUpdate()
        '-------------------------------------------------------
        IsInit = False
        '-------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Rebuilds the field list after a single selection change made by the user.
    ''' </summary>
    Private Sub CorLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CorLst.SelectedIndexChanged
        '-------------------------------------------------------
        If Not IsInit Then
            '---------------------------------------------------
            FieldsUpdate()
            '---------------------------------------------------
        End If
        '-------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Clears the borehole selection, after which FieldsUpdate leaves FldLst empty.
    ''' </summary>
    Private Sub CorNon_Click(sender As Object, e As EventArgs) Handles CorNon.Click
        '-------------------------------------------------------
        IsInit = True
        '-------------------------------------------------------
        For IndLst = 0 To CorLst.Items.Count - 1
            '---------------------------------------------------
            CorLst.SetSelected(IndLst, False)
            '---------------------------------------------------
        Next
        '-------------------------------------------------------
        FieldsUpdate()
        '-------------------------------------------------------
        IsInit = False
        '-------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Selects every listed field. Unlike the borehole buttons, this triggers no refresh; the
    ''' selection is only read by Accept.
    ''' </summary>
    Private Sub FldAll_Click(sender As Object, e As EventArgs) Handles FldAll.Click
        '-------------------------------------------------------
        For IndLst = 0 To FldLst.Items.Count - 1
            '---------------------------------------------------
            FldLst.SetSelected(IndLst, True)
            '---------------------------------------------------
        Next
        '-------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Clears the field selection. With boreholes selected and the field list enabled, Accept then
    ''' shows the Nothing to Do message.
    ''' </summary>
    Private Sub FldNon_Click(sender As Object, e As EventArgs) Handles FldNon.Click
        '-------------------------------------------------------
        For IndLst = 0 To FldLst.Items.Count - 1
            '---------------------------------------------------
            FldLst.SetSelected(IndLst, False)
            '---------------------------------------------------
        Next
        '-------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Saves the three output options under ObjKey whenever the form closes, whether by Accept,
    ''' Cancel or otherwise; MainForm_Load reads them back.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        '-------------------------------------------------------
        RegPutValue("MapWorks", ObjKey, "ConStr", ConStr.Checked)
        RegPutValue("MapWorks", ObjKey, "SepPts", SepPts.Checked)
        RegPutValue("MapWorks", ObjKey, "DelOld", DelOld.Checked)
        '-------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Applies the theme and restores the options, with defaults of consolidated on, separate off
    ''' and delete old on. It then fills CorLst from the boreholes found in the drawing. Sorting
    ''' CorLst only changes the display order, because entries are still matched to WrkDic by their
    ''' text.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '-------------------------------------------------------
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        '-------------------------------------------------------
        If Not Debugger.IsAttached Then Me.Text = "MapWorks " + Me.Text
        '-------------------------------------------------------
        ConStr.Checked = RegGetValue("MapWorks", ObjKey, "ConStr", True)
        SepPts.Checked = RegGetValue("MapWorks", ObjKey, "SepPts", False)
        DelOld.Checked = RegGetValue("MapWorks", ObjKey, "DelOld", True)
        '-------------------------------------------------------
        Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
            '---------------------------------------------------
            WrkDic = CoresInDrawing()
            '---------------------------------------------------
            If WrkDic.Count > 0 Then
                '-----------------------------------------------
                For Each ItemDic As KeyValuePair(Of String, ObjectId) In WrkDic
                    '-------------------------------------------
                    CorLst.Items.Add(ItemDic.Key)
                    '-------------------------------------------
                Next
                '-----------------------------------------------
                CorLst.Sorted = True
                '-----------------------------------------------
            End If
            '---------------------------------------------------
            TR.Commit()
            '---------------------------------------------------
        End Using
        '-------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Handles both output check boxes. Separate points mode uses no field list and never empties
    ''' layers, so the field frame and DelOld are disabled while it is checked.
    ''' </summary>
    Private Sub OutputChanged(sender As Object, e As EventArgs) Handles SepPts.CheckedChanged, ConStr.CheckedChanged
        '-------------------------------------------------------
        FldFrm.Enabled = Not SepPts.Checked
        DelOld.Enabled = Not SepPts.Checked
        '-------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Hides the form while the user picks borehole blocks in the drawing, then adds the matching
    ''' names to the current selection, keeping earlier selections. The form is shown again whatever
    ''' the selection status.
    ''' </summary>
    Private Sub SelDwg_Click(sender As Object, e As EventArgs) Handles SelDwg.Click
        '-------------------------------------------------------
        FormHide(ActEdt, Me, False)
        '-------------------------------------------------------
        Dim SelFlt As SelectionFilter
        ' The filter keeps only block references that carry extended data of the GeoDatNam
        ' application; both conditions must hold.
        Dim SelLst As New List(Of TypedValue)
        '-------------------------------------------------------
        EchoString(ActEdt, "DS> Select Boreholes Process ...", True)
        '-------------------------------------------------------
        SelLst.Add(New TypedValue(DxfCode.Start, "INSERT"))
        SelLst.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, GeoDatNam))
        '-------------------------------------------------------
        SelFlt = New SelectionFilter(SelLst.ToArray)
        '-------------------------------------------------------
        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFlt)
        '-------------------------------------------------------
        If SelRes.Status = PromptStatus.OK Then
            '---------------------------------------------------
            Dim SelObj As List(Of ObjectId)
            '---------------------------------------------------
            SelObj = New List(Of ObjectId)(SelRes.Value.GetObjectIds)
            '---------------------------------------------------
            Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
                '-----------------------------------------------
                For Each ItemObj As ObjectId In SelObj
                    '-------------------------------------------
                    Dim BlkRef As BlockReference
                    ' The hole name is taken from the second value of that extended data, using
                    ' SplitLast with the ¦ separator. It is upper-cased before comparison, so only
                    ' list entries stored in upper case can match.
                    Dim ResBuf() As TypedValue
                    '-------------------------------------------
                    BlkRef = ItemObj.GetObject(OpenMode.ForRead)
                    '-------------------------------------------
                    ResBuf = BlkRef.GetXDataForApplication(GeoDatNam).AsArray
                    '-------------------------------------------
                    Dim HolNam As String = SplitLast(ResBuf(1).Value.ToString, "¦")
                    '-------------------------------------------
                    For IndLst = 0 To CorLst.Items.Count - 1
                        '---------------------------------------
                        If CorLst.Items(IndLst) = HolNam.ToUpper Then
                            '-----------------------------------
                            CorLst.SetSelected(IndLst, True)
                            '-----------------------------------
                        End If
                        '---------------------------------------
                    Next
                    '-------------------------------------------
                Next
                '-----------------------------------------------
                TR.Commit()
                '-----------------------------------------------
            End Using
            '---------------------------------------------------
            FieldsUpdate()
            '---------------------------------------------------
        End If
        '-------------------------------------------------------
        FormShow(ActEdt, Me, False)
        '-------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Opens the help topic keyed by ObjKey.
    ''' </summary>
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        '-------------------------------------------------------
        ShowHelp(ActEdt, ObjKey)
        '-------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Refills FldLst with the sorted union of column names over all selected boreholes, reading
    ''' each data table again. Clearing the list drops any previous field selection, and with no
    ''' borehole selected the list stays empty.
    ''' </summary>
    Private Sub FieldsUpdate()

        '-------------------------------------------------------
        FldLst.Items.Clear()
        '-------------------------------------------------------
        Dim FldNam As New List(Of String)
        '-------------------------------------------------------
        For Each CorKey As String In CorLst.SelectedItems
            '---------------------------------------------------
            Dim CorDat As System.Data.DataTable
            '---------------------------------------------------
            CorDat = GetBoreData(WrkDic(CorKey))
            '---------------------------------------------------
            For Each ColDat As System.Data.DataColumn In CorDat.Columns
                '-----------------------------------------------
                If Not FldNam.Contains(ColDat.ColumnName) Then FldNam.Add(ColDat.ColumnName)
                '-----------------------------------------------
            Next
            '---------------------------------------------------
        Next
        '-------------------------------------------------------
        FldNam.Sort()
        '-------------------------------------------------------
        Me.FldLst.Items.AddRange(FldNam.ToArray)
        '-------------------------------------------------------
    End Sub

End Class
