' Places one block reference per row of a loaded CSV file into the active AutoCAD drawing. On
' load, the form fills the block list, restores rotation and scale from the registry and reads the
' drawing's coordinate code. Loading a file fills every dropdown with the drawing's blocks or
' layers plus each column name in brackets, and guesses columns from their names. On accept, each
' setting is resolved per row, either as a literal or as the value of the bracketed column.
' Coordinates then pass through a ProjectX converter from "LL84" to the drawing code before a
' block is inserted, all inside one transaction.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports DotNetSupp

Public Class PrjBlkPlace
    ''' <summary>
    ''' Drawing coordinate code read in MainForm_Load; Accept_Click uses it as the target of the
    ''' coordinate conversion.
    ''' </summary>
    Dim DwgCod As String = ""
    ''' <summary>
    ''' Count of block definitions known to the form. It is set on load and raised by BlkBld_Click,
    ''' and Accept_Click refuses to run while it is zero.
    ''' </summary>
    Dim BlkCnt As Integer = 0
    ''' <summary>
    ''' Registry section and help key shared by load, closing and the help button.
    ''' </summary>
    Dim ObjKey As String = "PrjBlkPlc"
    ''' <summary>
    ''' Rows and columns of the loaded CSV file, filled by FilSel_Click and read by both
    ''' Accept_Click and BlkBld_Click.
    ''' </summary>
    Dim WrkDat As New DataTable
    '
    ' *** Main Button Accept Configuration
    ' *** From ACAD and AutoCad_Base
    '
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' Only the first failing check sets Stat, so the user sees one message at a time.
        Dim Stat As String = ""
        If (WrkDat.Rows.Count = 0) Then
            Stat = "No Data Records Loaded From File"
        ElseIf (BlkCnt = 0) Then
            Stat = "No Block Defintions Available"
        ElseIf (GenStrings.IsInvalid(BlkHor.Text)) Then
            Stat = "No Easting Coordinate Field Selected"
        ElseIf (GenStrings.IsInvalid(BlkVer.Text)) Then
            Stat = "No Nothing Coordinate Field Selected"
        End If
        '
        If (GenStrings.IsInvalid(Stat)) Then
            ' The progress bar is sized to all rows and bumped once per row, including rows
            ' skipped for an empty block name.
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", WrkDat.Rows.Count)
            '
            Using tx = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Using cnv = New ProjectX("LL84", DwgCod)
                    For Each ItmRow As DataRow In WrkDat.Rows
                        '
                        ' *** Get Block Name
                        '
                        Dim BlkTxt As String = BlkNam.Text
                        ' A bracketed entry names a column, and the name is compared exactly as it
                        ' was built in FilSel_Click. If no column matches, the bracketed text
                        ' itself stays as the value.
                        If (BlkNam.Text.StartsWith("[") = True) Then
                            For ItmCol = 0 To WrkDat.Columns.Count - 1
                                If ("[" & WrkDat.Columns(ItmCol).ColumnName & "]" = BlkNam.Text) Then
                                    BlkTxt = ItmRow(ItmCol).ToString
                                    Exit For
                                End If
                            Next
                        End If
                        '
                        ' *** Process
                        '
                        If (GenStrings.IsValid(BlkTxt) = True) Then
                            '
                            ' *** Get Easting
                            '
                            Dim HOr As Double = GenStrings.ToDouble(BlkHor.Text)
                            ' The same literal-or-column rule applies to each field. For example,
                            ' "[East]" takes that row's East value, while "125.0" is used for
                            ' every row.
                            If (BlkHor.Text.StartsWith("[") = True) Then
                                For ItmCol = 0 To WrkDat.Columns.Count - 1
                                    If ("[" & WrkDat.Columns(ItmCol).ColumnName & "]" = BlkHor.Text) Then
                                        HOr = GenStrings.ToDouble(ItmRow(ItmCol).ToString)
                                        Exit For
                                    End If
                                Next
                            End If
                            '
                            ' *** Get Northing
                            '
                            Dim VOr As Double = GenStrings.ToDouble(BlkVer.Text)
                            If (BlkVer.Text.StartsWith("[") = True) Then
                                For ItmCol = 0 To WrkDat.Columns.Count - 1
                                    If ("[" & WrkDat.Columns(ItmCol).ColumnName & "]" = BlkVer.Text) Then
                                        VOr = GenStrings.ToDouble(ItmRow(ItmCol).ToString)
                                        Exit For
                                    End If
                                Next
                            End If
                            '
                            ' *** Get Elevation
                            '
                            Dim EOr As Double = GenStrings.ToDouble(BlkElv.Text)
                            If (BlkElv.Text.StartsWith("[") = True) Then
                                For ItmCol = 0 To WrkDat.Columns.Count - 1
                                    If ("[" & WrkDat.Columns(ItmCol).ColumnName & "]" = BlkElv.Text) Then
                                        EOr = GenStrings.ToDouble(ItmRow(ItmCol).ToString)
                                        Exit For
                                    End If
                                Next
                            End If
                            '
                            ' *** Get Scale
                            '
                            Dim BSc As Double = GenStrings.ToDouble(BlkScl.Text)
                            If (BlkScl.Text.StartsWith("[") = True) Then
                                For ItmCol = 0 To WrkDat.Columns.Count - 1
                                    If ("[" & WrkDat.Columns(ItmCol).ColumnName & "]" = BlkScl.Text) Then
                                        BSc = GenStrings.ToDouble(ItmRow(ItmCol).ToString)
                                        Exit For
                                    End If
                                Next
                            End If
                            '
                            ' *** Get Rotation
                            '
                            Dim BRt As Double = GenStrings.ToDouble(BlkRot.Text)
                            If (BlkRot.Text.StartsWith("[") = True) Then
                                For ItmCol = 0 To WrkDat.Columns.Count - 1
                                    If ("[" & WrkDat.Columns(ItmCol).ColumnName & "]" = BlkRot.Text) Then
                                        BRt = GenStrings.ToDouble(ItmRow(ItmCol).ToString)
                                        Exit For
                                    End If
                                Next
                            End If
                            '
                            ' *** Get Layer
                            '
                            Dim BLy As String = BlkLay.Text
                            If (BlkLay.Text.StartsWith("[") = True) Then
                                For ItmCol = 0 To WrkDat.Columns.Count - 1
                                    If ("[" & WrkDat.Columns(ItmCol).ColumnName & "]" = BlkLay.Text) Then
                                        BLy = ItmRow(ItmCol).ToString
                                        Exit For
                                    End If
                                Next
                            End If
                            '
                            ' *** Add Block
                            '
                            Dim BR As BlockTableRecord =
                                SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, BlkTxt, OpenMode.ForWrite)
                            '
                            ' *** Get Attributes
                            '
                            Dim TagLst = SupExtBlockRec.TagList(BR)
                            ' Fills attributes by matching each tag of the block to a column name,
                            ' ignoring case. The first matching column is used, and a tag already
                            ' present in the dictionary is not added again.
                            Dim AttLst As New Dictionary(Of String, String)
                            For Each ItmKey In TagLst
                                For ItmCol = 0 To WrkDat.Columns.Count - 1
                                    If WrkDat.Columns(ItmCol).ColumnName.ToUpper = ItmKey.ToUpper Then
                                        Dim AttKey As String = ItmRow(ItmCol)
                                        If (AttLst.ContainsKey(ItmKey) = True) Then Exit For
                                        AttLst.Add(ItmKey, AttKey)
                                        Exit For
                                    End If
                                Next
                            Next
                            '
                            ' *** Convert Coordinates
                            '
                            cnv.TransformXYZ(HOr, VOr, EOr)
                            '
                            Dim BRf As BlockReference =
                                    SupExtBlockRec.AddInsert(SupExtEditor.ActSpc, BR, New Point3d(HOr, VOr, EOr), BSc, BRt, AttLst)
                            ' The layer is looked up or added by the resolved name from BlkLay,
                            ' once per inserted block.
                            BRf.LayerId =
                                SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, BLy, -1)
                        End If
                        '
                        ' *** Rows
                        '
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                    Next
                End Using
                ' Commit happens only after every row is processed; leaving the Using without it
                ' discards the inserts.
                tx.Commit()
            End Using
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            ' The form closes only after a successful run; a failed check keeps it open with the
            ' message.
            Close()
        Else
            MsgBox(Stat, MsgBoxStyle.Exclamation)
        End If
    End Sub
    Private Sub BlkBld_Click(sender As System.Object, e As System.EventArgs) Handles BlkBld.Click
        ' A date-time key names the new block definition. If the block table already holds that
        ' name, nothing is built and BlkCnt stays unchanged.
        Dim NewKey As String = GenDateTime.DateTimeKey(Nothing)
        Dim activeDb As Database = (Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database)
        '
        Using tx = activeDb.TransactionManager.StartTransaction()
            ' The block table must be opened for write so a new record can be added to it.
            Dim bt As BlockTable = activeDb.BlockTableId.GetObject(OpenMode.ForWrite)
            If Not bt.Has(NewKey) Then
                Using btAttDef As New BlockTableRecord
                    btAttDef.Name = NewKey
                    bt.Add(btAttDef)
                    tx.AddNewlyCreatedDBObject(btAttDef, True)
                    Dim StrLst As New List(Of String)
                    ' Three fixed entries come first, then one entry per CSV column carrying the
                    ' column name and an offset. SupExtBlockRec.AddStrings builds the definition
                    ' from these strings, so tags of this block can later line up with the columns
                    ' Accept_Click matches by name.
                    StrLst.Add("LL,0,-1.0,0.0,1.0,0.0")
                    StrLst.Add("LL,0,0.0,-1.0,0.0,1.0")
                    StrLst.Add("LC,0,0.0,0.0,0.5")
                    Dim ColOfs As Integer = 0
                    For Each ItmCol As DataColumn In WrkDat.Columns
                        StrLst.Add("TA,255,1.2," & ColOfs.ToString & "," & ItmCol.ColumnName & ",1.0,BL")
                        ' Each column's entry gets a lower offset than the previous one, stacking
                        ' them downward.
                        ColOfs -= 1.6
                    Next
                    SupExtBlockRec.AddStrings(btAttDef, StrLst)
                End Using
                ' The new block becomes the current choice so Accept_Click uses it for every row.
                BlkNam.Items.Add(NewKey)
                BlkNam.Text = NewKey
                BlkCnt += 1
            End If
            tx.Commit()
        End Using
        '
        ' *** Prompt for Selection
        '
        BlkNam.Focus()
        ' Accept is enabled here because a block now exists, even if none did when the form
        ' opened.
        Accept.Enabled = True
    End Sub
    '
    ' *** Main Button Cancel Configuration
    ' *** From ACAD and AutoCad_Base
    '
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    '
    ' *** Button Configuration
    '
    Private Sub FilSel_Click(sender As System.Object, e As System.EventArgs) Handles FilSel.Click
        Dim OFD As New OpenFileDialog
        OFD.Filter = "Comma Separated Values File (*.csv)|*.csv"
        OFD.Title = "Select Data File"
        If (OFD.ShowDialog() = DialogResult.OK) Then
            ' Loads the chosen file into WrkDat; all dropdown lists are then rebuilt from scratch
            ' for the new columns.
            DotNetSupp.GenDataTable.LoadCSV(WrkDat, OFD.FileName)
            FilNam.Text = OFD.FileName
            BlkNam.Items.Clear()
            BlkHor.Items.Clear()
            BlkVer.Items.Clear()
            BlkElv.Items.Clear()
            BlkScl.Items.Clear()
            BlkRot.Items.Clear()
            BlkLay.Items.Clear()
            '
            ' *** Populate Blocks and Layers Dropdowns
            '
            Using prdTx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                ' Blocks and layers are re-read inside a transaction, so a block built earlier
                ' with the B button appears again.
                BlkNam.Items.AddRange(SupExtDatabase.BlockList(SupExtDatabase.ActDbs, False, False).ToArray)
                BlkLay.Items.AddRange(SupExtDatabase.LayerList(SupExtDatabase.ActDbs, False).ToArray)
                prdTx.Commit()
            End Using
            '
            ' *** Populate Fields Dropdown
            '
            For Each ItmCol As DataColumn In WrkDat.Columns
                Dim ColNam As String = ItmCol.ColumnName
                BlkNam.Items.Add("[" & ColNam & "]")
                BlkHor.Items.Add("[" & ColNam & "]")
                ' Each match sets the field, so a later column wins over an earlier one. With
                ' columns "Lat" and "Long", "[Long]" goes to easting and "[Lat]" to northing.
                If (ColNam.ToUpper = "BLOCKNAME") Then BlkNam.Text = "[" & ColNam & "]"
                If (ColNam.ToUpper.Contains("EAST") Or ColNam.ToUpper.Contains("LONG")) Then BlkHor.Text = "[" & ColNam & "]"
                BlkVer.Items.Add("[" & ColNam & "]")
                If (ColNam.ToUpper.Contains("NORTH") Or ColNam.ToUpper.Contains("LAT")) Then BlkVer.Text = "[" & ColNam & "]"
                BlkElv.Items.Add("[" & ColNam & "]")
                If (ColNam.ToUpper.Contains("ELEV") Or ColNam.ToUpper.Contains("HGT")) Then BlkElv.Text = "[" & ColNam & "]"
                BlkScl.Items.Add("[" & ColNam & "]")
                If (ColNam.ToUpper.Contains("SCALE")) Then BlkScl.Text = "[" & ColNam & "]"
                BlkRot.Items.Add("[" & ColNam & "]")
                If (ColNam.ToUpper.Contains("ROTAT")) Then BlkRot.Text = "[" & ColNam & "]"
                BlkLay.Items.Add("[" & ColNam & "]")
                If (ColNam.ToUpper.Contains("LAYER")) Then BlkLay.Text = "[" & ColNam & "]"
            Next
            '
            If (Not (BlkNam.Text.StartsWith("[") AndAlso BlkNam.Items.Contains(BlkNam.Text))) Then BlkNam.SelectedIndex = IIf(BlkNam.Items.Count > 0, 0, -1)
            ' The layer falls back to the first item unless a LAYER column was picked.
            If (Not (BlkLay.Text.StartsWith("[") AndAlso BlkLay.Items.Contains(BlkLay.Text))) Then BlkLay.SelectedIndex = 0
            ' Building a block needs the column list, so the button is enabled only after a file
            ' is loaded.
            BlkBld.Enabled = True
        End If
    End Sub
    '
    ' *** Main Form Configuration
    '
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Rotation and scale are saved as typed, literal or bracketed column, and restored by
        ' MainForm_Load.
        GenRegistry.RegPutValue("MapWorks", ObjKey, "BlkRot", BlkRot.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "BlkScl", BlkScl.Text)
    End Sub
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Dark styling follows the editor theme.
        If (SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True) Then
            GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If
        '
        ' *** Load
        '
        BlkRot.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "BlkRot", "0.0")
        BlkScl.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "BlkScl", "50.0")
        '
        ' *** Populate
        '
        Using PrjBld As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim BlkLst As List(Of String) = SupExtDatabase.BlockList(SupExtDatabase.ActDbs, False, False)
            ' BlkCnt is left at zero when the drawing has no blocks, which keeps Accept_Click
            ' blocked until one is built.
            If (BlkLst.Count > 0) Then
                BlkNam.Items.AddRange(BlkLst.ToArray)
                BlkCnt = BlkLst.Count
            End If
            '
            ' *** Load Code
            '
            DwgCod = Project.DwgCodeGet
            '
            ' *** Commit
            '
            PrjBld.Commit()
        End Using
    End Sub
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Shown runs after Load has filled the list, so an empty list here means the drawing has
        ' no blocks.
        If (BlkNam.Items.Count = 0) Then
            MsgBox("No Blocks Found!" & vbCrLf & vbCrLf & "After loading file, use" & vbCrLf & "[B] button to build one.", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    '
    ' *** Main Form Help Button Configuration
    ' *** From ACAD and AutoCad_Base
    '
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' Help is keyed by the same ObjKey used for the registry settings.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
End Class
