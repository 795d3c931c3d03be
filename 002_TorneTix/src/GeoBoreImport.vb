' Imports borehole data into the active drawing from four sources: a grid of .hol files, a pair of
' comma-separated header and geology files, an .ags text file, and a table-based database. Each
' tab of the form has its own Accept routine, chosen by tab name. Each routine reads its source
' into a per-hole attribute dictionary and a layer table. Inside one transaction it then inserts
' the borehole block at the collar point, puts it on the borehole layer, attaches xdata and stores
' the layer table against the new block. The file-picker and combo events on a tab must run before
' its Accept, because the accept routines read file paths and column names straight from those
' controls.
Imports System.IO
Imports System.Text
Imports DotNetSupp
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry


Public Class GeoBoreImport
    Inherits Form

    ''' <summary>
    ''' Key under which FormClosing stores the last tab in the registry and MainForm_Load reads it
    ''' back; ShowHelp also uses it to pick the help topic.
    ''' </summary>
    Private ObjKey As String = "GeoBorImp"
    ''' <summary>
    ''' Code-to-strata lookup used by GinAccept for layer descriptions. It is replaced only when the
    ''' chosen .cst file exists, so a table loaded on an earlier Accept stays in use on later runs
    ''' of the same form instance. While it is Nothing, layers without a description field get NO
    ''' DESCRIPTION.
    ''' </summary>
    Private StrTbl As DataTable = Nothing

    'Code strating from here was moved from Geology3D Project. It was created to keep MapWorks support framework clean
    'Code performs different borehole data file convresion
#Region "GEOFORM"

    ''' <summary>
    ''' Runs the importer of the visible tab, matched by page name. Only a True result closes the
    ''' form, so a failed or empty import leaves the dialog open with its settings kept. A page name
    ''' outside the four cases leaves the flag False.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        Dim OkyFlg As Boolean = False
        Select Case TabCon.SelectedTab.Name
            Case "ImpAgs" : OkyFlg = AgsAccept()
            Case "ImpAsc" : OkyFlg = AscAccept()
            Case "ImpGin" : OkyFlg = GinAccept()
            Case "ImpHol" : OkyFlg = HolAccept()
        End Select
        If OkyFlg = True Then Close()

    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Close()

    End Sub
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        'Save the last tab page used
        GenRegistry.RegPutValue("MapWorks", ObjKey, "LstPag", TabCon.SelectedTab.Name)

    End Sub
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Check to see if this is to use dark colors
        If DarkTheme(ActEdt) = True Then SetDark(Me, AppUseBlu)

        'Check to see if running in IDE
        If Environment.CurrentDirectory.Contains("Visual Studio") = True Then Text = "MapWorks " & Text

        'Restore the last tab page used
        Dim LstPag As String = GenRegistry.RegGetValue("MapWorks", ObjKey, "LstPag", "ImpHol")
        ' The stored page name indexes TabPages by key; on first use the default ImpHol selects
        ' the .hol tab.
        TabCon.SelectedTab = TabCon.TabPages(LstPag)

    End Sub
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' When CoreBlockCheck reports True, the user is told the block named by GeoBorBlk was
        ' defined, so they know the drawing changed before any import ran.
        If CoreBlockCheck() Then EchoString(ActEdt, "Borehole Block [" & GeoBorBlk & "] Defined ... Drawing Modification Occurred.", True)

    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    'HOL Files
    Private Function HolAccept() As Boolean

        ' Returns False with a warning only when the grid is empty. Once the loop finishes it
        ' returns True, even if some rows could not be read.
        Dim OutFlg As Boolean = False
        If HolGrd.RowCount > 0 Then

            ProgressInit(ActEdt, "Importing: ", HolGrd.RowCount)
            ' All inserts share one transaction that is committed after the loop. An exception in
            ' any row disposes it uncommitted, so no block from this run is kept.
            Using tr As Transaction = ActDbs.TransactionManager.StartTransaction()

                'Get the block for the import
                Dim ms As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                ' Model space and the borehole block record are opened once and reused for every
                ' insert in the loop.
                Dim bt As BlockTableRecord = BlockRecByName(ActDbs, GeoBorBlk, OpenMode.ForWrite)
                For h As Integer = 0 To HolGrd.RowCount - 1

                    'Create the data table to hold the data
                    Dim TmpTbl As New DataTable

                    'Get the data
                    Dim TmpDic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                    ' Grid column 1 holds the folder with its trailing backslash and column 0 the
                    ' file name, so joining them rebuilds the full path, e.g. C:\Data\ plus
                    ' BH1.hol.
                    Dim TmpCmp As String = HolGrd.Item(1, h).Value & HolGrd.Item(0, h).Value
                    ' CoreProRead fills the case-insensitive header dictionary and the layer
                    ' table. When it returns False the row gets no block and no status text, but
                    ' the progress bar still advances below.
                    If CoreProRead(TmpCmp, TmpDic, TmpTbl) = True Then

                        'Build the outgoing block attribute list
                        Dim TmpXid As New List(Of Integer)
                        Dim TmpBld As New List(Of Object)
                        ' Xdata starts with group code 1001 carrying the registered application
                        ' name in GeoDatNam, followed by 1000 string entries of key¦value pairs.
                        ' XdataSet writes the two lists as parallel arrays, so they must stay the
                        ' same length.
                        TmpXid.Add(1001) : TmpBld.Add(GeoDatNam)

                        Dim TmpOut As New Dictionary(Of String, String)
                        Dim TmpVal(1) As String
                        ' Only keys that upper-case to exactly NORTH or EAST are left out of the
                        ' attributes. A key such as NORTHING still sets the Y coordinate below and
                        ' is also kept as an attribute.
                        TmpVal(0) = "NORTH" : TmpVal(1) = "EAST"
                        Dim TmpCol As New List(Of String)(TmpVal)

                        Dim dY As Double, dX As Double, dZ As Double
                        For Each kvp As KeyValuePair(Of String, String) In TmpDic
                            If kvp.Key.ToUpper.StartsWith("NORTH") = True Then dY = GenStrings.ToDouble(kvp.Value)
                            If kvp.Key.ToUpper.StartsWith("EAST") = True Then dX = GenStrings.ToDouble(kvp.Value)
                            If kvp.Key.ToUpper.StartsWith("COLLAR") = True Then dZ = GenStrings.ToDouble(kvp.Value)


                            ' TmpDic compares keys ignoring case, so its keys are already unique
                            ' in upper case and adding the upper-cased key to TmpOut cannot meet a
                            ' duplicate.
                            If TmpCol.Contains(kvp.Key.ToUpper) = False Then

                                'Add it to the list
                                TmpXid.Add(1000) : TmpBld.Add(kvp.Key & "¦" & kvp.Value)

                                'Add to dictionary
                                TmpOut.Add(kvp.Key.ToUpper, kvp.Value)

                            End If

                        Next

                        'Add the borehole block
                        Dim TmpPt As New Point3d(dX, dY, dZ)
                        ' The point is X east, Y north, Z collar. The attributes passed are the
                        ' filtered, upper-cased TmpOut rather than the full TmpDic.
                        Dim TmpBlk As BlockReference = AddInsert(ms, bt, TmpPt, GeoBorScl, 0, TmpOut)

                        'Add the layer to the object
                        TmpBlk.LayerId = LayerAdd(ActDbs, GeoBorLay, -1)

                        'Add the block link
                        XdataSet(TmpBlk, TmpXid.ToArray, TmpBld.ToArray)

                        'Save the dictionary
                        SetBoreData(TmpBlk.ObjectId, TmpTbl)

                        'Note the import as complete
                        HolGrd.Item(2, h).Value = "Borehole Imported Successfully"

                    End If

                    'Update the progress
                    ProgressBump(ActEdt)

                Next

                'Finished
                tr.Commit()

            End Using

            'Clean up the screen
            ProgressStop(ActEdt) : ActEdt.UpdateScreen()
            ' Success is reported even when no row was read, which lets Accept_Click close the
            ' form.
            OutFlg = True

        Else
            MsgBox("Nothing To Do!", MsgBoxStyle.Exclamation, Text)
        End If

        Return OutFlg

    End Function
    ''' <summary>
    ''' Appends each chosen .hol file as a new grid row without checking for duplicates, so a file
    ''' picked twice is imported twice.
    ''' </summary>
    Private Sub HolAdd_Click(sender As System.Object, e As System.EventArgs) Handles HolAdd.Click

        'Load files
        Using ofd As New OpenFileDialog

            'Prepare for the multiselect operation
            ofd.Filter = "CorePro Drillhole Files (*.hol)|*.hol"
            ofd.Title = "Select Hole Files"
            ofd.Multiselect = True

            'Show the dialog
            If ofd.ShowDialog = DialogResult.OK Then

                'Declare the arguments to add to the datagrid
                For Each File As String In ofd.FileNames

                    'Gather the file and file path
                    Dim TmpFil As String = Path.GetFileName(File)
                    ' The trailing backslash is added here so HolAccept can join folder and file
                    ' name by plain concatenation.
                    Dim TmpPth As String = Path.GetDirectoryName(File) & "\"

                    'Add to list
                    HolGrd.Rows.Add(TmpFil, TmpPth)

                Next

            End If

        End Using

    End Sub
    Private Sub HolNew_Click(sender As System.Object, e As System.EventArgs) Handles HolNew.Click

        ' After the grid is cleared, HolAccept shows Nothing To Do and keeps the form open.
        HolGrd.Rows.Clear()

    End Sub

    'ASC Files
    Private Function AscAccept() As Boolean

        'Declare the array of base parameters to be added to every new blocka
        Dim Fld As New List(Of String)
        ' Fld lists the four header columns used for the hole name and position. Every other
        ' header column is copied into the block attributes below.
        Fld.Add(AscIds.Text) : Fld.Add(AscNor.Text)
        Fld.Add(AscEas.Text) : Fld.Add(AscElv.Text)

        'Load the header and geology tables
        Dim HdrTbl As New DataTable
        ' Both files are loaded in full before the transaction starts; the geology rows for each
        ' hole are found later by filtering on the ID column.
        LoadCSV(HdrTbl, AscHdr.Text)
        Dim GeoTbl As New DataTable
        LoadCSV(GeoTbl, AscGeo.Text)

        'Indicate the size of the progress operation
        ProgressInit(ActEdt, "Importing: ", HdrTbl.Rows.Count)

        'Start the transaction
        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction()

            'Get the block for the import
            Dim ms As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            Dim bt As BlockTableRecord = BlockRecByName(ActDbs, GeoBorBlk, OpenMode.ForWrite)

            'Iterate the dataview rows
            For Each HdrRow As DataRow In HdrTbl.Rows

                'Get the data for the new bore
                Dim ThaId As String = HdrRow(AscIds.Text)
                ' Each cell is converted to Double on assignment, so a coordinate or elevation
                ' that cannot convert throws and abandons the whole transaction. ThaEb receives
                ' the AscNor column and ThaNb the AscEas column.
                Dim ThaEb As Double = HdrRow(AscNor.Text)
                Dim ThaNb As Double = HdrRow(AscEas.Text)
                Dim ThaEl As Double = HdrRow(AscElv.Text)

                'Declare the dictionary
                Dim TmpDic As New Dictionary(Of String, String)
                ' NAME and COLLAR are added first, with COLLAR formatted to two decimals (e.g.
                ' 12.3 becomes 12.30). An unmapped header column literally named NAME or COLLAR
                ' would repeat a key and make Add throw.
                TmpDic.Add("NAME", ThaId)
                TmpDic.Add("COLLAR", ThaEl.ToString("F2"))
                For z As Integer = 0 To HdrTbl.Columns.Count - 1
                    Dim TmpRow As String = HdrTbl.Columns(z).ColumnName
                    Dim TmpVal As String = HdrRow(TmpRow)
                    If Fld.Contains(TmpRow) = False Then TmpDic.Add(TmpRow, TmpVal)
                Next

                'Declare the structures
                Dim TmpXid As New List(Of Integer)
                Dim TmpBld As New List(Of Object)
                ' This xdata list is built from the whole TmpDic, so it includes NAME, COLLAR and
                ' every unmapped header column, in dictionary order.
                TmpXid.Add(1001) : TmpBld.Add(GeoDatNam)

                For Each kvp As KeyValuePair(Of String, String) In TmpDic

                    TmpXid.Add(1000) : TmpBld.Add(kvp.Key & "¦" & kvp.Value)

                Next

                'Create the bore
                Dim TmpTbl As DataTable = NewBoreEmpty()

                'Load the geology information
                ' =================================================================================================================
                Dim TmpFld As New List(Of String)
                ' TmpFld lists the mapped geology columns. Any other geology column is added to
                ' the bore table as a text column and copied unchanged into each layer row.
                TmpFld.Add(AscIds.Text)
                TmpFld.Add(AscCod.Text) : TmpFld.Add(AscDes.Text)
                TmpFld.Add(AscTh1.Text) : TmpFld.Add(AscTh2.Text)
                TmpFld.Add(AscStr.Text) : TmpFld.Add(AscCom.Text)

                Dim TmpExt As New List(Of String)
                For z As Integer = 0 To GeoTbl.Columns.Count - 1
                    Dim TmpNam As String = GeoTbl.Columns(z).ColumnName
                    If TmpFld.Contains(TmpNam) = False Then
                        ' Columns the bore table already has, such as Code or Depth, are neither
                        ' added again nor copied from the source. TmpExt is rebuilt per hole
                        ' because each hole gets a fresh table.
                        If TmpTbl.Columns.Contains(TmpNam) = False Then
                            TmpTbl.Columns.Add(TmpNam, GetType(String))
                            TmpExt.Add(TmpNam)
                        End If

                    End If

                Next

                ' Apostrophes in the hole name are doubled for the filter expression, e.g. BH'1
                ' becomes AscIds = 'BH''1'. Without that, the Select expression would end early at
                ' the quote.
                Dim StrRow As DataRow() = GeoTbl.Select(AscIds.Text & " = '" & ThaId.Replace("'", "''") & "'")
                If StrRow.Length > 0 Then

                    'Get the thickness value
                    Dim dTot As Double = 0.0, dBtm As Double = ThaEl
                    ' Layers are taken in the order the filter returns them. dTot is the depth
                    ' below the collar and dBtm the elevation at the base of the previous layer,
                    ' starting from the collar elevation.
                    For g As Integer = 0 To StrRow.GetUpperBound(0)

                        'Get the row
                        Dim OutRow As DataRow = StrRow(g)
                        'Set the thickness value
                        Dim dThk As Double = 0.0
                        ' With no second thickness column, the first column is the thickness
                        ' itself. Otherwise thickness is first minus second, e.g. base 5.0 minus
                        ' top 2.0 gives 3.0. Val reads a leading number and gives 0 for text it
                        ' cannot read.
                        If AscTh2.Text = "" Then
                            dThk = Val(OutRow(AscTh1.Text))
                        Else
                            dThk = Val(OutRow(AscTh1.Text)) - Val(OutRow(AscTh2.Text))
                        End If

                        'Add the row to the input table
                        Dim NewRow As DataRow = TmpTbl.NewRow
                        NewRow("Code") = OutRow(AscCod.Text)
                        If NewRow("Code") = "" Then NewRow("Code") = "???"
                        NewRow("Description") = OutRow(AscDes.Text)
                        NewRow("Thick") = dThk
                        ' Depth and Elevation describe the layer base. For a collar of 100 and
                        ' thicknesses 2 then 3, the rows get Depth 2, Elevation 98, then Depth 5,
                        ' Elevation 95.
                        NewRow("Depth") = dTot + dThk
                        NewRow("Elevation") = dBtm - dThk
                        ' A blank strata combo means the file has no strata column, and the layer
                        ' gets an empty Strata value.
                        If AscStr.Text.Length > 0 Then NewRow("Strata") = OutRow(AscStr.Text) Else NewRow("Strata") = ""
                        NewRow("Split") = ""
                        NewRow("Comment") = OutRow(AscCom.Text)


                        'Add the remaining table values
                        For Each Col As String In TmpExt
                            NewRow(Col) = OutRow(Col)
                        Next
                        TmpTbl.Rows.Add(NewRow)
                        'Increment the place marker
                        dTot += dThk : dBtm -= dThk

                    Next

                End If
                ' =================================================================================================================

                'Create the hole name
                Dim TmpPnt As New Point3d(ThaNb, ThaEb, ThaEl)
                ' ThaNb holds the AscEas value and ThaEb the AscNor value, so the insert point is
                ' X east, Y north, with the collar elevation as Z.
                Dim TmpBlk As BlockReference = AddInsert(ms, bt, TmpPnt, GeoBorScl, 0, TmpDic)

                'Add the layer to the object
                TmpBlk.LayerId = LayerAdd(ActDbs, GeoBorLay, -1)

                'Add the block link
                XdataSet(TmpBlk, TmpXid.ToArray, TmpBld.ToArray)

                'Save the dictionary
                SetBoreData(TmpBlk.ObjectId, TmpTbl)

                'Increase the progress
                ProgressBump(ActEdt)

            Next

            'Clean up the screen
            ProgressStop(ActEdt) : ActEdt.UpdateScreen()

            'Successful end of the process
            tr.Commit()

        End Using

        ' Always returns True, so an empty header file inserts nothing and still closes the form.
        Return True

    End Function
    ''' <summary>
    ''' Reads only the first line of the chosen header file to list its column names in the four
    ''' position combos, then guesses which column fills each role.
    ''' </summary>
    Private Sub AscSe1_Click(sender As System.Object, e As System.EventArgs) Handles AscSe1.Click

        'Declare the openfiledialog
        Using ofd As New OpenFileDialog

            ofd.Filter = "All Supported Formats|*.csv;*.txt" & _
                         "|Comma Separated Values File (*.csv)|*.csv" & _
                         "|Ascii Text Files (*.txt)|*.txt"
            ofd.Title = "Select Header File"

            If ofd.ShowDialog = DialogResult.OK Then

                'Populate the textbox
                AscHdr.Text = ofd.FileName
                AscIds.Items.Clear()
                AscNor.Items.Clear()
                AscEas.Items.Clear()
                AscElv.Items.Clear()

                Dim IdsFld As String, NorFld As String
                Dim EasFld As String, ElvFld As String
                IdsFld = "" : NorFld = "" : EasFld = "" : ElvFld = ""

                'Declare the file objects
                Using TxtFil As New StreamReader(AscHdr.Text, Encoding.Default)

                    'Read the first line as the header and chomp it
                    Dim TmpFst As String = TxtFil.ReadLine
                    ' The line is split on bare commas with no quote handling, so quotes stay part
                    ' of the names and a quoted name containing a comma splits in two. The file
                    ' must have at least one line, or Split is called on Nothing.
                    Dim TmpCss As New List(Of String)(TmpFst.Split(","))
                    For Each TmpVal As String In TmpCss
                        AscIds.Items.Add(TmpVal) : AscNor.Items.Add(TmpVal)
                        AscEas.Items.Add(TmpVal) : AscElv.Items.Add(TmpVal)
                        ' The ElseIf chain gives each column at most one role, and the ID test
                        ' comes first as a substring test; a column named GRIDNORTH is therefore
                        ' taken as the ID, not as north. For each role, the last matching column
                        ' wins.
                        If TmpVal.ToUpper.Contains("ID") = True Then
                            IdsFld = TmpVal
                        ElseIf TmpVal.ToUpper.StartsWith("NORTH") = True Then
                            NorFld = TmpVal
                        ElseIf TmpVal.ToUpper.StartsWith("EAST") = True Then
                            EasFld = TmpVal
                        ElseIf TmpVal.ToUpper.Contains("GROUND") = True Or TmpVal.ToUpper.Contains("COLLAR") = True Then
                            ElvFld = TmpVal
                        End If

                    Next

                    'Close the file
                    TxtFil.Close()

                End Using

                'Set the default index
                AscIds.Text = IIf(IdsFld.Length > 0, IdsFld, AscIds.Items.Item(0))
                AscNor.Text = IIf(NorFld.Length > 0, NorFld, AscNor.Items.Item(0))
                AscEas.Text = IIf(EasFld.Length > 0, EasFld, AscEas.Items.Item(0))
                AscElv.Text = IIf(ElvFld.Length > 0, ElvFld, AscElv.Items.Item(0))

            End If

        End Using

    End Sub
    ''' <summary>
    ''' Reads the geology file's first line to fill the six layer combos and guesses the code,
    ''' description and depth columns from exact upper-case names.
    ''' </summary>
    Private Sub AscSe2_Click(sender As System.Object, e As System.EventArgs) Handles AscSe2.Click

        'Declare the openfiledialog
        Using ofd As New OpenFileDialog

            ofd.Filter = "All Supported Formats|*.csv;*.txt" & _
                         "|Comma Separated Values File (*.csv)|*.csv" & _
                         "|Ascii Text Files (*.txt)|*.txt"
            ofd.Title = "Select Header File"

            If ofd.ShowDialog = DialogResult.OK Then

                'Populate the textbox
                AscGeo.Text = ofd.FileName
                AscCod.Items.Clear()
                AscDes.Items.Clear()
                AscTh1.Items.Clear()
                AscTh2.Items.Clear()
                ' The strata combo gets a leading blank item and, with no name test for strata,
                ' starts on it. AscAccept reads a blank strata combo as no strata column.
                AscStr.Items.Clear() : AscStr.Items.Add("")
                AscCom.Items.Clear()

                Dim TenFld1 As String, TenFld2 As String
                Dim ThaFld1 As String, ThaFld2 As String
                Dim StrFld1 As String, ComFld1 As String
                TenFld1 = "" : TenFld2 = "" : ThaFld1 = ""
                ThaFld2 = "" : StrFld1 = "" : ComFld1 = ""

                'Declare the file objects
                Using TxtFil As New StreamReader(AscGeo.Text, Encoding.Default)

                    'Read the first line as the header and chomp it
                    Dim TmpFst As String = TxtFil.ReadLine
                    Dim TmpCss As New List(Of String)(TmpFst.Split(","))
                    For Each TmpVal As String In TmpCss
                        AscCod.Items.Add(TmpVal) : AscDes.Items.Add(TmpVal)
                        AscTh1.Items.Add(TmpVal) : AscTh2.Items.Add(TmpVal)
                        AscStr.Items.Add(TmpVal) : AscCom.Items.Add(TmpVal)
                        ' Matches are exact, apart from the DESC prefix: LEGCODE goes to code,
                        ' GEOLOGYCODE to description, DEPTHBASE and DEPTHTOP to the thickness
                        ' pair, and any column starting with DESC to comment.
                        If TmpVal.ToUpper = "LEGCODE" Then
                            TenFld1 = TmpVal
                        ElseIf TmpVal.ToUpper = "GEOLOGYCODE" Then
                            TenFld2 = TmpVal
                        ElseIf TmpVal.ToUpper = "DEPTHBASE" Then
                            ThaFld1 = TmpVal
                        ElseIf TmpVal.ToUpper = "DEPTHTOP" Then
                            ThaFld2 = TmpVal
                        ElseIf TmpVal.ToUpper.StartsWith("DESC") = True Then
                            ComFld1 = TmpVal
                        End If

                    Next

                    'Close the file
                    TxtFil.Close()

                End Using

                'Set the default index
                AscCod.Text = IIf(TenFld1.Length > 0, TenFld1, AscCod.Items.Item(0))
                AscDes.Text = IIf(TenFld2.Length > 0, TenFld2, AscDes.Items.Item(0))
                AscTh1.Text = IIf(ThaFld1.Length > 0, ThaFld1, AscTh1.Items.Item(0))
                ' Without a DEPTHTOP column, the second thickness combo falls back to the first
                ' column and AscAccept subtracts that column's value. Clearing this combo makes
                ' the first thickness column the thickness itself.
                AscTh2.Text = IIf(ThaFld2.Length > 0, ThaFld2, AscTh2.Items.Item(0))
                AscStr.Text = IIf(StrFld1.Length > 0, StrFld1, AscStr.Items.Item(0))
                AscCom.Text = IIf(ComFld1.Length > 0, ComFld1, AscCom.Items.Item(0))

            End If

        End Using

    End Sub

    'AGS Files
    Private Function AgsAccept() As Boolean

        ' Needs only a path. Any file that parses without an exception returns True, even one with
        ' no HOLE rows. Unlike the other importers, no progress bar is shown.
        Dim OutFlg As Boolean = False
        If AgsDbs.Text.Length > 0 Then

            'Rewrite the text file as a csv file
            Dim BuiStr As String = ""
            Dim SrcLst As New List(Of String)
            Using sr As New StreamReader(AgsDbs.Text, Encoding.Default)
                While sr.Peek >= 0

                    Dim Lin As String = sr.ReadLine
                    If Lin.Length > 0 Then

                        'Identify multi-line comments and add them to the string builder
                        'otherwise add them to the list
                        If BuiStr.EndsWith(",") = True Then
                            SrcLst(SrcLst.Count - 1) &= Lin
                        Else
                            SrcLst.Add(Lin)
                        End If

                        'Build the comparison string
                        BuiStr = Lin

                    End If

                End While

                'Close the file
                sr.Close()

            End Using

            'Chew the resultant text into a usable list
            Dim SrcAry As New List(Of String)
            For Each TmpLin As String In SrcLst

                'Build the array
                TmpLin = TmpLin.Replace(Chr(34) & "," & Chr(34), "¦")
                TmpLin = TmpLin.Replace(Chr(34), "")

                'Ignore the unneeded rows
                If TmpLin.StartsWith("<UNITS>") = True Then Continue For

                'Check to see if it is the added line
                If TmpLin.StartsWith("<CONT>") = True Then

                    'Get the comparison strings
                    Dim LinStr As String = SrcAry(SrcAry.Count - 1)
                    Dim LinAry As New List(Of String)(LinStr.Split("¦"))
                    Dim CurAry As New List(Of String)(TmpLin.Split("¦"))
                    ' Fields after the <CONT> marker are appended to the same positions of the
                    ' previous row, e.g. "Clay with" plus " gravel" gives "Clay with gravel". A
                    ' continuation with more fields than that row, or one before any row, throws.
                    For x As Integer = 1 To CurAry.Count - 1
                        LinAry(x) &= CurAry(x)
                    Next

                    'Save the value
                    LinStr = Join(LinAry.ToArray, "¦")
                    SrcAry(SrcAry.Count - 1) = LinStr

                Else

                    'Add a new line
                    SrcAry.Add(TmpLin)

                End If

            Next

            'Declare the input data table
            SrcLst.Clear() : SrcLst.AddRange(SrcAry.ToArray)

            'Declare DataTable Items
            Dim HdrStr As String = "", HdrTbl As New DataTable
            Dim HolTbl As New DataTable, GeoTbl As New DataTable

            'Chew out each line of the text file
            For z As Integer = 0 To SrcLst.Count - 1
                Dim StrLin As String = SrcLst(z)
                ' A line with no separator is a group heading; stripping the asterisks turns
                ' **HOLE into HOLE, which then routes the following rows.
                If StrLin.Contains("¦") = False Then

                    'Get the comparison string
                    HdrStr = StrLin.Replace("*", "")

                Else

                    'Get the row
                    Dim TmpLst As New List(Of String)(StrLin.Split("¦"))
                    ' Within each group, the first row supplies the column names, with * and ?
                    ' removed (*HOLE_ID becomes HOLE_ID). Later rows fill columns by position and
                    ' throw if longer than the header. Groups other than ABBR, HOLE and GEOL are
                    ' skipped.
                    Select Case HdrStr.ToUpper
                        Case "ABBR"
                            If HdrTbl.Columns.Count = 0 Then
                                For Each Cole As String In TmpLst
                                    Cole = Cole.Replace("*", "").Replace("?", "")
                                    HdrTbl.Columns.Add(Cole)
                                Next

                            Else

                                Dim RowOut As DataRow = HdrTbl.Rows.Add
                                For x As Integer = 0 To TmpLst.Count - 1
                                    RowOut(x) = TmpLst(x)

                                Next

                            End If

                        Case "HOLE"
                            If HolTbl.Columns.Count = 0 Then
                                For Each Cole As String In TmpLst
                                    Cole = Cole.Replace("*", "").Replace("?", "")
                                    HolTbl.Columns.Add(Cole)
                                Next

                            Else

                                Dim RowOut As DataRow = HolTbl.Rows.Add
                                For x As Integer = 0 To TmpLst.Count - 1
                                    RowOut(x) = TmpLst(x)

                                Next

                            End If

                        Case "GEOL"
                            If GeoTbl.Columns.Count = 0 Then
                                For Each Cole As String In TmpLst
                                    Cole = Cole.Replace("*", "").Replace("?", "")
                                    GeoTbl.Columns.Add(Cole)
                                Next

                            Else

                                Dim RowOut As DataRow = GeoTbl.Rows.Add
                                For x As Integer = 0 To TmpLst.Count - 1
                                    RowOut(x) = TmpLst(x)

                                Next

                            End If

                    End Select

                End If

            Next

            'Create the bore
            Using tr As Transaction = ActDbs.TransactionManager.StartTransaction()

                'Get the block for the import
                Dim ms As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                Dim bt As BlockTableRecord = BlockRecByName(ActDbs, GeoBorBlk, OpenMode.ForWrite)

                ' One block is inserted for each HOLE data row, all inside the single transaction
                ' committed after the loop.
                For w As Integer = 0 To HolTbl.Rows.Count - 1

                    'Get the data for the new bore
                    Dim ThaId As String = HolTbl.Rows(w).Item("HOLE_ID")
                    ' Val turns a blank or non-numeric coordinate into 0. HOLE_NATE becomes X,
                    ' HOLE_NATN becomes Y and HOLE_GL becomes Z.
                    Dim ThaEb As Double = Val(HolTbl.Rows(w).Item("HOLE_NATE"))
                    Dim ThaNb As Double = Val(HolTbl.Rows(w).Item("HOLE_NATN"))
                    Dim ThaEl As Double = Val(HolTbl.Rows(w).Item("HOLE_GL"))

                    'Check the coordinates
                    Dim PntOut As New Point3d(ThaEb, ThaNb, ThaEl)
                    ' A zero coordinate or elevation only produces a warning on the command line;
                    ' the block is still inserted at that point.
                    If PntOut.X = 0 Or PntOut.Y = 0 Then EchoString(ActEdt, "DS> Borehole [" & ThaId & "] Coordinates Absent !!!", True)
                    If PntOut.Z = 0 Then EchoString(ActEdt, "DS> Borehole [" & ThaId & "] Elevation Absent !!!", True)

                    'Create the bore
                    Dim TmpTbl As DataTable = NewBoreEmpty()

                    'Load the geology information
                    Dim StrAry As DataRow() = If(GeoTbl.Columns.Contains("HOLE_ID"), GeoTbl.Select("HOLE_ID = '" & ThaId.Replace("'", "''") & "'"), New DataRow() {})
                    ' Without a GEOL group or a HOLE_ID column in it, the filter is skipped and
                    ' the hole gets an empty layer table.
                    If StrAry.Length > 0 Then

                        Dim dDpt As Double = 0.0, dElv As Double = PntOut.Z
                        For g As Integer = 0 To StrAry.GetUpperBound(0)

                            'Get the thickness value
                            Dim StrRow As DataRow = StrAry(g)
                            ' Top and base are converted from text, and the absolute difference
                            ' makes their order irrelevant: top 1.2 and base 3.0 give 1.8. Depth
                            ' is the running sum of thicknesses, so a gap between layers does not
                            ' appear in Depth.
                            Dim dTop As Double = StrRow("GEOL_TOP"), dBtm As Double = StrRow("GEOL_BASE")
                            Dim dThk As Double = Math.Abs(dTop - dBtm)

                            'Add the row to the input table
                            Dim NewRow As DataRow = TmpTbl.NewRow
                            NewRow("Code") = StrRow("GEOL_LEG")

                            ' The legend code is looked up in the ABBR group. ABBR_DESC is used
                            ' only for exactly one match; otherwise the row's GEOL_GEOL text is
                            ' used.
                            Dim StrRef As DataRow() = If(HdrTbl.Columns.Contains("ABBR_CODE"), HdrTbl.Select("ABBR_CODE = '" & StrRow("GEOL_LEG") & "'"), New DataRow() {})
                            If StrRef.Length = 1 Then
                                NewRow("Description") = StrRef(0)("ABBR_DESC")
                            Else
                                NewRow("Description") = StrRow("GEOL_GEOL")
                            End If

                            NewRow("Comment") = StrRow("GEOL_DESC")
                            NewRow("Thick") = dThk
                            NewRow("Depth") = dDpt + dThk
                            NewRow("Elevation") = dElv - dThk
                            NewRow("Strata") = ""
                            NewRow("Split") = ""
                            TmpTbl.Rows.Add(NewRow)

                            'Increment the place marker
                            dDpt += dThk : dElv -= dThk

                        Next

                    End If

                    'Declare the structures
                    Dim TmpXid As New List(Of Integer)
                    Dim TmpBld As New List(Of Object)
                    TmpXid.Add(1001) : TmpBld.Add(GeoDatNam)
                    ' The xdata gets NAME here and later every hole column except the three
                    ' coordinate columns. COLLAR goes only into the attribute dictionary.
                    TmpXid.Add(1000) : TmpBld.Add("NAME¦" & ThaId)

                    'Create the dictionary
                    Dim TmpDic As New Dictionary(Of String, String)
                    TmpDic.Add("NAME", ThaId)
                    TmpDic.Add("COLLAR", ThaEl.ToString("F2"))

                    'Add the additional elements
                    Dim TmpVal() As String = {"HOLE_NATE", "HOLE_NATN", "HOLE_GL"}
                    Dim TmpCol As New List(Of String)(TmpVal)
                    For Each Cole As DataColumn In HolTbl.Columns
                        Dim DatCole As String = Cole.ColumnName.ToUpper
                        Dim DatValu As String = HolTbl.Rows(w).Item(Cole.ColumnName)

                        'Ensure that the output does not exceed the allowed width
                        If DatCole.Length + DatValu.Length > 250 Then
                            DatValu = DatValu.Substring(0, 250 - DatCole.Length)
                        End If

                        ' The exclusion is an exact upper-case match, so HOLE_ID and every other
                        ' hole column also become attributes. A column whose upper-case name is
                        ' NAME or COLLAR would repeat a key and make Add throw.
                        If TmpCol.Contains(DatCole) = False Then

                            'Add it to the list
                            TmpXid.Add(1000)
                            TmpBld.Add(DatCole & "¦" & DatValu)

                            'Add to dictionary
                            TmpDic.Add(Cole.ColumnName.ToUpper, HolTbl.Rows(w).Item(Cole.ColumnName))

                        End If

                    Next

                    'Add the borehole block
                    Dim TmpBlk As BlockReference = AddInsert(ms, bt, PntOut, GeoBorScl, 0, TmpDic)

                    'Add the layer to the object
                    TmpBlk.LayerId = LayerAdd(ActDbs, GeoBorLay, -1)

                    'Add the block link
                    XdataSet(TmpBlk, TmpXid.ToArray, TmpBld.ToArray)

                    'Save the dictionary
                    SetBoreData(TmpBlk.ObjectId, TmpTbl)

                Next
                ' Committed only after every hole is inserted, so an exception in any hole
                ' discards the whole import.
                tr.Commit()

            End Using

            'Clean up the screen
            ActEdt.UpdateScreen()

            'Finished
            OutFlg = True

        Else

            MsgBox("File Name is Blank", MsgBoxStyle.Exclamation, Text)

        End If

        Return OutFlg

    End Function
    Private Sub AgsSel_Click(sender As System.Object, e As System.EventArgs) Handles AgsSel.Click

        'Declare the openfiledialog
        Using ofd As New OpenFileDialog
            ofd.Filter = "AGS Geology Projects|*.ags"
            ofd.Title = "Select Project"

            If ofd.ShowDialog = DialogResult.OK Then

                'Populate the textbox
                AgsDbs.Text = ofd.FileName

            End If

        End Using

    End Sub

    'gINT Data 
    Private Function GinAccept() As Boolean

        ' Returns False silently when the database file does not exist, and with a message when
        ' either table name is blank. It also returns False with no message when the point table
        ' has no rows.
        Dim OutFlg As Boolean = False
        If GinDbs.Text.Length > 0 Then
            If IO.File.Exists(GinDbs.Text) = True Then
                If GinPts.Text.Length > 0 AndAlso GinSmp.Text.Length > 0 Then

                    'Get the strata table and read the codes
                    If File.Exists(GinCst.Text) Then StrTbl = GeoBoreSupport.StrataTableGet(GinCst.Text)

                    'Import the point
                    Cursor = Cursors.WaitCursor : GenSystem.DoEvents()

                    EchoString(ActEdt, "DS> Reading Point Table ...", False)
                    ' Both tables are read whole into memory before the transaction starts; layers
                    ' are then filtered per hole from SmpTbl.
                    Dim PntTbl As DataTable = DbGetDataTable(GinDbs.Text, GinPts.Text)
                    EchoString(ActEdt, "DS> Reading Point Table ... Done.", True)

                    EchoString(ActEdt, "DS> Reading Sample Table ...", False)
                    Dim SmpTbl As DataTable = DbGetDataTable(GinDbs.Text, GinSmp.Text)
                    EchoString(ActEdt, "DS> Reading Sample Table ... Done.", True)

                    'Set the cursor
                    Cursor = Cursors.Default : GenSystem.DoEvents()

                    If PntTbl.Rows.Count > 0 Then

                        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction()

                            'Get the block for the import
                            Dim ms As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                            Dim bt As BlockTableRecord = BlockRecByName(ActDbs, GeoBorBlk, OpenMode.ForWrite)

                            'Set the progress
                            ProgressInit(ActEdt, "Importing: ", PntTbl.Rows.Count)

                            'Start the import
                            For v As Integer = 0 To PntTbl.Rows.Count - 1

                                'Get the boredata
                                Dim ThaId As String = PntTbl.Rows(v).Item(GinNam.Text)
                                ' ChkTot receives the column mapped in GinTot.
                                Dim ChkTot As Double = 0.0

                                'Declare the dictionary
                                Dim ValYrs As String
                                Dim TmpDic As New Dictionary(Of String, String)
                                Dim dElev As Double, dNorth As Double, dEast As Double
                                ' COLLAR is added with the default 0 so the key exists. It is
                                ' overwritten once the loop below has read the elevation column.
                                TmpDic.Add("NAME", ThaId) : TmpDic.Add("COLLAR", dElev.ToString("F2"))
                                For Each Flde As DataColumn In PntTbl.Columns
                                    Dim TmpCol As String = Flde.ColumnName

                                    ' Each point column is compared with the mapped field names,
                                    ' and the first matching case wins. The mapped name column
                                    ' matches none, so it is also kept as an attribute under its
                                    ' own name. DBNull values become empty strings. A column named
                                    ' NAME or COLLAR would repeat a key and make Add throw.
                                    Select Case TmpCol
                                        Case GinNor.Text : dNorth = PntTbl.Rows(v).Item(Flde.Ordinal)
                                        Case GinEas.Text : dEast = PntTbl.Rows(v).Item(Flde.Ordinal)
                                        Case GinElv.Text : dElev = PntTbl.Rows(v).Item(Flde.Ordinal)
                                        Case GinTot.Text : ChkTot = PntTbl.Rows(v).Item(Flde.Ordinal)
                                        Case Else

                                            'Get the data value
                                            ValYrs = ""
                                            If IsDBNull(PntTbl.Rows(v).Item(Flde.Ordinal)) = False Then
                                                ValYrs = PntTbl.Rows(v).Item(Flde.Ordinal).ToString
                                            End If
                                            TmpDic.Add(PntTbl.Columns.Item(Flde.Ordinal).ColumnName, ValYrs)
                                    End Select

                                Next

                                'Set the collar elevation of this bore
                                TmpDic("COLLAR") = dElev.ToString("F2")

                                'Create the bore
                                Dim TmpTbl As DataTable = NewBoreEmpty()

                                'Set the output values
                                Dim StrFld As String = GinNam.Text & " = '" & ThaId.Replace("'", "''") & "'"
                                ' The hole name is escaped by doubling apostrophes, and layers are
                                ' sorted by the top-depth field so depths accumulate downward in
                                ' order.
                                Dim OrdFld As String = GinDep.Text & " ASC"

                                'Get the borehole geology information from the sample table and populate the new bore
                                Dim TmpRpt As DataRow() = SmpTbl.Select(StrFld, OrdFld)
                                If TmpRpt.Length > 0 Then

                                    ' dDpt runs down from 0 and dBtm down from the collar
                                    ' elevation, each by the thickness of every accepted layer.
                                    Dim dDpt As Double = 0.0, dDif As Double, dTop As Double = 0.0, dBtm As Double = dElev
                                    For u As Integer = 0 To TmpRpt.GetUpperBound(0)

                                        'Identify the top and bottom of unit
                                        Dim dRef As DataRow = TmpRpt(u)
                                        ' DBNull depths become empty strings. A layer missing
                                        ' either depth is skipped entirely, adding no row and
                                        ' leaving the running depth and elevation unchanged.
                                        Dim ValTop As String = IIf(Not IsDBNull(dRef(GinDep.Text)), dRef(GinDep.Text), "")
                                        Dim ValBtm As String = IIf(Not IsDBNull(dRef(GinBot.Text)), dRef(GinBot.Text), "")
                                        dDif = 0.0
                                        If ValTop.Length > 0 AndAlso ValBtm.Length > 0 Then
                                            ' The two strings are converted to Double for the
                                            ' subtraction: a top of 1.5 and a bottom of 4.0 give a
                                            ' thickness of 2.5.
                                            dDif = ValBtm - ValTop

                                            'Get the strata
                                            Dim CodOut As String = dRef(GinCod.Text).ToString
                                            If CodOut.Length = 0 Then CodOut = "???"

                                            Dim StrOut As String = ""
                                            ' A chosen description field takes priority. Otherwise
                                            ' the code is looked up in the strata table, where
                                            ' exactly one match is required. With neither, the
                                            ' text becomes NO DESCRIPTION.
                                            If GinDes.Text.Length > 0 Then
                                                StrOut = dRef(GinDes.Text).ToString

                                            ElseIf StrTbl IsNot Nothing Then

                                                'Get the strata
                                                Dim ThaStr() As DataRow = StrTbl.Select("Code = '" & CodOut & "'")
                                                If ThaStr.Length = 1 Then
                                                    StrOut = ThaStr(0)("Strata")
                                                End If

                                            End If
                                            If StrOut.Length = 0 Then StrOut = "NO DESCRIPTION"

                                            'Get the strat value
                                            Dim DxfOut As String = ""
                                            If GinStr.Text.Length > 0 Then DxfOut = dRef(GinStr.Text)

                                            'Get the comment value
                                            Dim ComOut As String = ""
                                            If GinCom.Text.Length > 0 Then ComOut = dRef(GinCom.Text).ToString

                                            'Add the row to the input table
                                            Dim NewRow As DataRow = TmpTbl.NewRow
                                            NewRow("Code") = CodOut
                                            NewRow("Description") = StrOut
                                            NewRow("Thick") = dDif
                                            ' For a collar of 50 with layers 0–1.5 and 1.5–4.0,
                                            ' the rows get Depth 1.5, Elevation 48.5, then Depth
                                            ' 4.0, Elevation 46.0.
                                            NewRow("Depth") = dDpt + dDif
                                            NewRow("Elevation") = dBtm - dDif
                                            NewRow("Strata") = DxfOut
                                            NewRow("Split") = ""
                                            NewRow("Comment") = ComOut
                                            TmpTbl.Rows.Add(NewRow)

                                            'Increment the place marker
                                            dDpt = dDpt + dDif : dBtm -= dDif
                                        End If

                                    Next

                                End If

                                'Build the outgoing block attribute list
                                Dim TmpXid As New List(Of Integer)
                                Dim TmpBld As New List(Of Object)
                                TmpXid.Add(1001) : TmpBld.Add(GeoDatNam)
                                For Each kvp As KeyValuePair(Of String, String) In TmpDic
                                    TmpXid.Add(1000) : TmpBld.Add(kvp.Key & "¦" & kvp.Value)
                                Next

                                'Add the borehole block
                                Dim TmpPnt As New Point3d(dEast, dNorth, dElev)
                                ' The insert point is X east, Y north, Z the collar elevation read
                                ' from the point table.
                                Dim TmpBlk As BlockReference = AddInsert(ms, bt, TmpPnt, GeoBorScl, 0, TmpDic)

                                'Add the layer to the object
                                TmpBlk.LayerId = LayerAdd(ActDbs, GeoBorLay, -1)

                                'Add the block link
                                XdataSet(TmpBlk, TmpXid.ToArray, TmpBld.ToArray)

                                'Save the dictionary
                                SetBoreData(TmpBlk.ObjectId, TmpTbl)

                                'Update the progress
                                ProgressBump(ActEdt)

                            Next

                            'Finished
                            tr.Commit()

                        End Using

                        'Clean up the screen
                        ProgressStop(ActEdt) : ActEdt.UpdateScreen()

                        ' The count reported is the number of point rows, each of which produced
                        ' one block.
                        EchoString(ActEdt, "DS> Total of (" & PntTbl.Rows.Count.ToString & ") Boreholes Imported.", True)
                        OutFlg = True

                    End If

                Else
                    MsgBox("Field Names Not Designated ... Evaluation Needed?", MsgBoxStyle.Exclamation, Text)

                End If

            End If

        Else
            MsgBox("No File Selected", MsgBoxStyle.Exclamation, Text)
        End If

        Return OutFlg

    End Function
    ''' <summary>
    ''' Picks the .cst file that GinAccept loads into StrTbl when the path exists.
    ''' </summary>
    Private Sub GinCss_Click(sender As System.Object, e As System.EventArgs) Handles GinCss.Click

        'Declare the openfiledialog
        Using ofd As New OpenFileDialog

            ofd.Filter = "Code Strata Tables|*.cst"
            ofd.Title = "Select Table"

            If ofd.ShowDialog = DialogResult.OK Then

                'Populate the textbox
                GinCst.Text = ofd.FileName

            End If

        End Using

    End Sub
    ''' <summary>
    ''' Lists the database's tables in both table combos and preselects POINT, preferring LITHOLOGY
    ''' over SAMPLE. Setting Text to a listed item selects it, which fires the SelectedIndexChanged
    ''' handlers that fill the field combos.
    ''' </summary>
    Private Sub GinEvl_Click(sender As System.Object, e As System.EventArgs) Handles GinEvl.Click

        If GinDbs.Text.Length > 0 Then
            If IO.File.Exists(GinDbs.Text) = True Then

                'Set the cursor
                Cursor = Cursors.WaitCursor : GenSystem.DoEvents()

                'Get a list of the available databases
                Dim AvlLst As List(Of String) = DbGetTableList(GinDbs.Text)

                'Add the available tables
                GinPts.Items.Clear()
                GinPts.Items.AddRange(AvlLst.ToArray)
                If Includes(GinPts, "POINT") Then GinPts.Text = "POINT"

                'Add the available tables
                GinSmp.Items.Clear()
                GinSmp.Items.AddRange(AvlLst.ToArray)
                If Includes(GinSmp, "LITHOLOGY") Then
                    GinSmp.Text = "LITHOLOGY"
                ElseIf Includes(GinSmp, "SAMPLE") Then
                    GinSmp.Text = "SAMPLE"
                End If

                'Set the cursor
                Cursor = Cursors.Default : GenSystem.DoEvents()
            Else
                MsgBox("Specified File Not Found", MsgBoxStyle.Exclamation, Text)
            End If

        Else
            MsgBox("No File Selected", MsgBoxStyle.Exclamation, Text)

        End If

    End Sub
    ''' <summary>
    ''' Refills the five point-field combos from the chosen table's fields, then preselects common
    ''' names; the user can change them before Accept.
    ''' </summary>
    Private Sub GinPts_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles GinPts.SelectedIndexChanged

        'Set the cursor
        Cursor = Cursors.WaitCursor : GenSystem.DoEvents()

        'Populate the available fields
        Dim FldLst As List(Of String) = DbGetFieldList(GinDbs.Text, GinPts.Text)

        'Clear the old list
        GinNam.Items.Clear()
        GinNor.Items.Clear()
        GinEas.Items.Clear()
        GinElv.Items.Clear()
        GinTot.Items.Clear()

        'Add the available fields
        GinNam.Items.AddRange(FldLst.ToArray)
        GinNor.Items.AddRange(FldLst.ToArray)
        GinEas.Items.AddRange(FldLst.ToArray)
        GinElv.Items.AddRange(FldLst.ToArray)
        GinTot.Items.AddRange(FldLst.ToArray)

        ' Any exception from these preset names is ignored, so the combos keep whatever state they
        ' reached.
        Try
            GinNam.Text = "PointID"
            GinNor.Text = "North"
            GinEas.Text = "East"
            GinElv.Text = "Elevation"
            GinTot.Text = "HoleDepth"

        Catch ex As Exception
            'Sailing smoothly
        End Try


        'Set the cursor
        Cursor = Cursors.Default : GenSystem.DoEvents()

    End Sub
    Private Sub GinSel_Click(sender As System.Object, e As System.EventArgs) Handles GinSel.Click

        'Declare the openfiledialog
        Using ofd As New OpenFileDialog

            ofd.Filter = "gINT Databases|*.gpj;*.mdb"
            ofd.Title = "Select Database"

            If ofd.ShowDialog = DialogResult.OK Then

                'Populate the textbox
                GinDbs.Text = ofd.FileName

            End If

        End Using

    End Sub
    ''' <summary>
    ''' Refills the six layer-field combos from the chosen sample table's fields.
    ''' </summary>
    Private Sub GinSmp_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles GinSmp.SelectedIndexChanged

        'Set the cursor
        Cursor = Cursors.WaitCursor : GenSystem.DoEvents()

        'Populate the available fields
        Dim FldLst As List(Of String) = DbGetFieldList(GinDbs.Text, GinSmp.Text)

        'Clear the old list
        GinCod.Items.Clear()
        GinDes.Items.Clear()
        GinDep.Items.Clear()
        GinBot.Items.Clear()
        GinStr.Items.Clear()
        GinCom.Items.Clear()

        'Add the available fields
        GinCod.Items.AddRange(FldLst.ToArray)
        GinDes.Items.AddRange(FldLst.ToArray)
        GinDep.Items.AddRange(FldLst.ToArray)
        GinBot.Items.AddRange(FldLst.ToArray)
        GinStr.Items.AddRange(FldLst.ToArray)
        GinCom.Items.AddRange(FldLst.ToArray)

        ' No default is set for the description or strata combo. They stay blank, so GinAccept
        ' uses the strata table for descriptions and writes empty Strata values.
        Try
            GinCod.Text = "USCS"
            GinDep.Text = "Depth"
            GinBot.Text = "Bottom"
            GinCom.Text = "Description"

        Catch ex As Exception
            'Sailing smoothly
        End Try

        'Set the cursor
        Cursor = Cursors.Default : GenSystem.DoEvents()

    End Sub

#End Region

End Class
