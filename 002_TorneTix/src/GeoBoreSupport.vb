' Stores and retrieves borehole data for AutoCAD drawing entities and for disk files. GetBoreData
' and SetBoreData turn a DataTable of layer rows into ¦-separated strings held in an Xrecord under
' the entity's extension dictionary, and back again. GetBoreHead reads header pairs from
' ¦-separated xdata strings on a block reference, and CoresInDrawing uses the same xdata to find
' cores by name. CoreProRead loads a version 2.0 binary file or a version 3.0 text file into a
' header dictionary and a string-typed table, while CoreProWrite always writes the 3.0 text
' layout. The drawing methods call GetObject, so they depend on a transaction the caller has
' already opened; only CoreBlockCheck starts and commits its own.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports DotNetSupp
Imports DataColumn = System.Data.DataColumn
Imports DataTable = System.Data.DataTable

Module GeoBoreSupport
    'User defined header for CorePro2.0 data files
    Private Structure cp20Header
        ''' <summary>
        ''' Member order, numeric sizes and VBFixedString widths together fix the byte layout that
        ''' FileGet reads in Binary mode. Reordering or resizing any member shifts every field after
        ''' it. Items is the record count that drives both record passes in CoreProRead.
        ''' </summary>
        Dim Items As Int16
        <VBFixedString(12)> Dim Core As String
        Dim North As Double
        Dim East As Double
        Dim Collar As Single
        Dim Depth As Single
        <VBFixedString(12)> Dim Quad As String
        <VBFixedString(12)> Dim County As String
        <VBFixedString(30)> Dim Driller As String
        <VBFixedString(10)> Dim DrillDate As String
        <VBFixedString(10)> Dim PostDate As String
        <VBFixedString(8)> Dim PostTime As String
        Dim Index As Integer
        <VBFixedString(1)> Dim Dlog As String
        <VBFixedString(1)> Dim Qdat As String
        <VBFixedString(1)> Dim Elog As String
        <VBFixedString(50)> Dim Located As String
        <VBFixedString(50)> Dim Comment As String
    End Structure

    'User defined record for CorePro2.0 data files
    Private Structure cp20Record
        ''' <summary>
        ''' One fixed-size layer record follows the header Items times. As with the header, this
        ''' member order and these widths must match the file byte for byte, because CoreProRead
        ''' seeks back to the first record and re-reads the records on that assumption.
        ''' </summary>
        <VBFixedString(4)> Dim Tcd As String
        <VBFixedString(30)> Dim Des As String
        Dim Thk As Single
        Dim Dep As Single
        Dim Elv As Single
        <VBFixedString(8)> Dim ISeam As String
        <VBFixedString(20)> Dim Comm As String
        <VBFixedString(1)> Dim Qtype As String
        Dim Moist As Single
        Dim Ash As Single
        Dim Sulf As Single
        Dim Btu As Int16
        Dim Np As Single
        Dim Pa As Single
        Dim Sdi As Single
        Dim Mark As Int16
    End Structure

    'User defined version header for CorePro2.0 data files
    Private Structure cpVersionId
        ''' <summary>
        ''' Read first so that the file position lands on the header. Its contents are not checked
        ''' here, because the version was already found by the text read in CoreProRead.
        ''' </summary>
        <VBFixedString(10)> Dim ReadWord As String
        <VBFixedString(6)> Dim ReadVers As String
    End Structure

    ''' <summary>
    ''' Key of the sub-dictionary inside the entity's extension dictionary that holds the bore
    ''' Xrecord.
    ''' </summary>
    Private DicNam As String = "DSMW_GEOBOREDICT"
    ''' <summary>
    ''' Key of the Xrecord inside that sub-dictionary. GetBoreData and SetBoreData must agree on
    ''' both names.
    ''' </summary>
    Private PriRec As String = "BOREDATA"

    ''' <summary>
    ''' Application name of the bore xdata. GetBoreHead reads it, and CoresInDrawing uses it as a
    ''' selection filter.
    ''' </summary>
    Public GeoDatNam As String = "DSMW_GEOBOREDATA"

    ''' <summary>
    ''' Rebuilds the table that SetBoreData stored. Returns an empty table with no columns when the
    ''' extension dictionary, sub-dictionary or Xrecord is missing, or when there are no more than
    ''' the three count items plus the column line.
    ''' </summary>
    Public Function GetBoreData(ByVal PrcOid As ObjectId) As DataTable
        Dim BrTbl As New DataTable
        Using PrcEnt As Entity = PrcOid.GetObject(OpenMode.ForRead)
            Dim XDcOid As ObjectId = PrcEnt.ExtensionDictionary
            If XDcOid.IsNull = False Then
                Using XDcDic As DBDictionary = XDcOid.GetObject(OpenMode.ForWrite, False)
                    If XDcDic.Contains(DicNam) = True Then
                        Dim BorDic As DBDictionary = XDcDic.GetAt(DicNam).GetObject(OpenMode.ForRead)
                        If BorDic.Contains(PriRec) = True Then
                            Dim DatRec As Xrecord = BorDic.GetAt(PriRec).GetObject(OpenMode.ForRead)
                            Dim Strs As New List(Of String)
                            Dim Typs As TypedValue
                            For Each Typs In DatRec.Data
                                Strs.Add(Typs.Value.ToString)
                            Next
                            ' Items 0 to 2 carry the version, row count and column count, each
                            ' taken through SplitLast on ¦. Item 3 is the ¦-joined column names,
                            ' and each later item holds one row.
                            If Strs.Count > 3 Then
                                Dim DatVer As Integer = Strs(0).SplitLast("¦")
                                Dim RowCnt As Integer = Strs(1).SplitLast("¦")
                                Dim ColCnt As Integer = Strs(2).SplitLast("¦")
                                Dim Fields As String = Strs(3)
                                Dim FilLst As New List(Of String)(Fields.Split("¦".ToCharArray))
                                Dim ColNam As String
                                For Each ColNam In FilLst
                                    ' Only Thick, Depth and Elevation (in any case) become Double
                                    ' columns, so a round trip through SetBoreData turns every
                                    ' other type, Long included, into String.
                                    Select Case ColNam.ToUpper
                                        Case "THICK", "DEPTH", "ELEVATION"
                                            BrTbl.Columns.Add(ColNam, GetType(Double))
                                        Case Else
                                            BrTbl.Columns.Add(ColNam, GetType(String))
                                    End Select
                                Next
                                For HolIdx As Integer = 1 To RowCnt
                                    Dim HolRow As DataRow = BrTbl.NewRow
                                    ' Row n sits at item n+3, so RowCnt must not exceed the number
                                    ' of stored row items.
                                    Dim RowDat As String = Strs(HolIdx + 3)
                                    Dim RowStr As New List(Of String)(RowDat.Split("¦".ToCharArray))
                                    ' Pads short rows with empty fields up to ColCnt. For example,
                                    ' "C1¦Coal¦2.5" with ColCnt 5 gains two "" entries.
                                    For ColIdx As Integer = RowStr.Count To ColCnt - 1
                                        RowStr.Add("")
                                    Next
                                    For ColIdx As Integer = 1 To ColCnt
                                        ' An empty field becomes 0.0 in a Double column but stays
                                        ' DBNull in a String column. Non-empty text is converted
                                        ' to the column type when it is assigned.
                                        If RowStr(ColIdx - 1) = "" Then
                                            If BrTbl.Columns(ColIdx - 1).DataType Is Type.GetType("System.Double") Then
                                                HolRow(ColIdx - 1) = 0.0
                                            End If
                                        Else
                                            HolRow(ColIdx - 1) = RowStr(ColIdx - 1)
                                        End If
                                    Next
                                    BrTbl.Rows.Add(HolRow)
                                Next
                            End If
                        End If
                    End If
                End Using
            End If
        End Using
        Return BrTbl
    End Function

    'Retrieve Dictionary of Header Data
    Public Function GetBoreHead(ByVal PrcOid As ObjectId) As Dictionary(Of String, String)
        Dim RetDic As New Dictionary(Of String, String)
        Dim BorBlk As BlockReference = PrcOid.GetObject(OpenMode.ForRead)
        Dim BorBls As ResultBuffer = BorBlk.GetXDataForApplication(GeoDatNam)
        If BorBls Is Nothing = False Then
            For Each RbfItm As TypedValue In BorBls
                If RbfItm.TypeCode = 1000 Then
                    Dim XdaStr As New List(Of String)(RbfItm.Value.ToString.Split("¦".ToCharArray))
                    RetDic.Add(XdaStr(0), XdaStr(1))
                End If
            Next
        End If
        Return RetDic
    End Function

    ''' <summary>
    ''' Default eight-column bore layout. Thick, Depth and Elevation are Double, matching the
    ''' columns GetBoreData types as Double.
    ''' </summary>
    Public Function NewBoreEmpty() As DataTable
        Dim RetTbl As New DataTable
        RetTbl.Columns.Add("Code", GetType(String))
        RetTbl.Columns.Add("Description", GetType(String))
        RetTbl.Columns.Add("Thick", GetType(Double))
        RetTbl.Columns.Add("Depth", GetType(Double))
        RetTbl.Columns.Add("Elevation", GetType(Double))
        RetTbl.Columns.Add("Strata", GetType(String))
        RetTbl.Columns.Add("Split", GetType(String))
        RetTbl.Columns.Add("Comment", GetType(String))
        Return RetTbl
    End Function

    'Make a Data Table Structure based on Dictionary of Column Names and Data Types
    Public Function NewBoreFields(ByVal ColDic As Dictionary(Of String, String)) As DataTable
        Dim RetTbl As New DataTable
        For Each ColRec As KeyValuePair(Of String, String) In ColDic
            Select Case ColRec.Value.ToUpper
                Case "DOUBLE"
                    RetTbl.Columns.Add(ColRec.Key, GetType(Double))
                Case "LONG"
                    RetTbl.Columns.Add(ColRec.Key, GetType(Long))
                Case Else
                    RetTbl.Columns.Add(ColRec.Key, GetType(String))
            End Select
        Next
        Return RetTbl
    End Function

    ''' <summary>
    ''' Writes the table in the item layout GetBoreData parses: three "name¦count" items, the column
    ''' line, then one item per row. The version is always 1. It needs SupExtEditor.ActTrn to be the
    ''' transaction in which the entity is opened, because new objects are registered there.
    ''' </summary>
    Public Function SetBoreData(ByVal PrcOid As ObjectId, ByVal HolDat As DataTable) As Boolean
        Dim RetVal As Boolean = False
        Using DatBuf As New ResultBuffer
            With DatBuf
                .Add(New TypedValue(1, "DataVers¦" & "1"))
                .Add(New TypedValue(1, "DataRows¦" & HolDat.Rows.Count.ToString))
                .Add(New TypedValue(1, "DataCols¦" & HolDat.Columns.Count.ToString))
                Dim ColDat As String = ""
                For Each DatCol As DataColumn In HolDat.Columns
                    ColDat &= IIf(ColDat.Length > 0, "¦", "")
                    ColDat &= DatCol.ColumnName
                Next
                .Add(New TypedValue(1, ColDat))
                For Each HolRow As DataRow In HolDat.Rows
                    Dim RowDat As String = ""
                    For Each DatVal As Object In HolRow.ItemArray
                        ' DBNull is written as an empty field, which GetBoreData reads back as 0.0
                        ' in a Double column or leaves as DBNull in a String column.
                        If IsDBNull(DatVal) Then DatVal = ""
                        RowDat &= IIf(RowDat.Length > 0, "¦", "")
                        ' Each value is joined through its string form, so a value containing ¦
                        ' would split into extra fields when read back.
                        RowDat &= DatVal
                    Next
                    .Add(New TypedValue(1, RowDat))
                Next
            End With
            Dim PrcEnt As Entity = PrcOid.GetObject(OpenMode.ForWrite)
            Dim XDcOid As ObjectId = PrcEnt.ExtensionDictionary
            ' The extension dictionary and sub-dictionary are created only when absent, so
            ' repeated calls reuse the same Xrecord.
            If XDcOid.IsNull Then
                PrcEnt.CreateExtensionDictionary()
                XDcOid = PrcEnt.ExtensionDictionary
            End If
            Using XDcDic As DBDictionary = XDcOid.GetObject(OpenMode.ForWrite, False)
                Dim BorDic As DBDictionary
                If XDcDic.Contains(DicNam) = True Then
                    BorDic = XDcDic.GetAt(DicNam).GetObject(OpenMode.ForWrite)
                Else
                    BorDic = New DBDictionary
                    XDcDic.SetAt(DicNam, BorDic)
                    SupExtEditor.ActTrn.AddNewlyCreatedDBObject(BorDic, True)
                End If
                Dim DatRec As New Xrecord
                ' When an Xrecord already exists, the new Xrecord is discarded and the stored one
                ' has its whole Data replaced, so rows from an earlier write never survive.
                If BorDic.Contains(PriRec) = True Then
                    DatRec = BorDic.GetAt(PriRec).GetObject(OpenMode.ForWrite)
                    DatRec.Data = DatBuf
                Else
                    DatRec.Data = DatBuf
                    BorDic.SetAt(PriRec, DatRec)
                    SupExtEditor.ActTrn.AddNewlyCreatedDBObject(DatRec, True)
                End If
                DatRec.Dispose()
                BorDic.Dispose()
                RetVal = True
            End Using
        End Using
        Return RetVal
    End Function

    'Make sure the core definition block does exist in the drawing
    Public Function CoreBlockCheck() As Boolean
        Dim RetVal As Boolean = False
        Using AcTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            If BlockList(ActDbs, False, False).Contains(GeoBorBlk) = False Then
                Dim BlkOid As ObjectId = BlockAdd(ActDbs, GeoBorBlk)
                Dim BlkRec As BlockTableRecord = BlkOid.GetObject(OpenMode.ForWrite)
                Dim BlkLst As New List(Of String)
                BlkLst.Add("PO,0,0.0,0.0")
                BlkLst.Add("LC,0,0.0,0.0,0.25")
                BlkLst.Add("LC,0,0.0,0.0,0.50")
                BlkLst.Add("TA,0,0.0,1.0,NAME,1.0,BC")
                BlkLst.Add("TA,0,0.0,-1.0,COLLAR,1.0,TC")
                BlkRec.AddStrings(BlkLst)
                RetVal = True
            End If
            AcTrn.Commit()
        End Using
        Return RetVal
    End Function

    ''' <summary>
    ''' Maps each core name to a block reference carrying the bore xdata. Array item 0 is the 1001
    ''' application name, so the name is taken from item 1 through SplitLast. The selection filter
    ''' guarantees the xdata exists. When names differ only by case, only the first selected
    ''' reference is kept.
    ''' </summary>
    Public Function CoresInDrawing() As Dictionary(Of String, ObjectId)
        Dim CorSet As New SortedDictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        Dim BbrIns As BlockReference
        Dim BbrNam As String
        Dim BbrArr As Array
        Dim BbrOid As ObjectId
        Dim FilLst As New List(Of TypedValue)
        FilLst.Add(New TypedValue(0, "INSERT"))
        FilLst.Add(New TypedValue(1001, GeoDatNam))
        Dim FilPnt As SelectionFilter = New SelectionFilter(FilLst.ToArray)
        Dim SelRes As PromptSelectionResult = ActEdt.SelectAll(FilPnt)
        If SelRes.Status = PromptStatus.OK Then
            For Each BbrOid In SelRes.Value.GetObjectIds
                BbrIns = BbrOid.GetObject(OpenMode.ForRead)
                BbrArr = BbrIns.GetXDataForApplication(GeoDatNam).AsArray
                Dim HolTyp As TypedValue = BbrArr(1)
                BbrNam = HolTyp.Value.ToString.SplitLast("¦")
                'Insure That Same Named Cores are Not Replicated
                If CorSet.ContainsKey(BbrNam) = False Then
                    CorSet.Add(BbrNam, BbrOid)
                End If
            Next
        End If
        Return CorSet.ToDictionary
    End Function

    ''' <summary>
    ''' HdrDic and HolDat must be existing instances, because they are cleared and refilled. The
    ''' version comes from the second text line when the first is "VERSION:". Any other version
    ''' returns False, with both HdrDic and HolDat left empty.
    ''' </summary>
    Public Function CoreProRead(ByVal FilNam As String, ByRef HdrDic As Dictionary(Of String, String), ByRef HolDat As DataTable) As Boolean
        Dim RetVal As Boolean = False
        HdrDic.Clear()
        HolDat.Rows.Clear()
        HolDat.Columns.Clear()
        Dim FilVer As String = ""
        'Find out what CorePro version we are looking at
        Using StmRea As New StreamReader(FilNam, System.Text.Encoding.Default)
            If StmRea.ReadLine = "VERSION:" Then FilVer = StmRea.ReadLine
            StmRea.Close()
        End Using
        Select Case FilVer
            Case "2.0"
                Dim version_id As cpVersionId = New cpVersionId
                Dim core_header As cp20Header = New cp20Header
                Dim record As cp20Record = New cp20Record
                Dim MoiSum, AshSum, SulSum, BtuSum, NpSum, PaSum, SdiSum As Double
                ' Binary mode lets FileGet fill the fixed-length structures straight from the
                ' file, one structure per call.
                Dim FilRef As Integer = FreeFile()
                FileOpen(FilRef, FilNam, Microsoft.VisualBasic.OpenMode.Binary) 'Open in 'Binary' so we get one char per access
                Try
                FileGet(FilRef, version_id)
                FileGet(FilRef, core_header)
                ' Only these ten header fields reach HdrDic. Depth, PostDate, PostTime, Index and
                ' the three flag fields are read but dropped.
                HdrDic.Add("Name", core_header.Core.TrimEnd)
                HdrDic.Add("North", core_header.North.ToString)
                HdrDic.Add("East", core_header.East.ToString)
                HdrDic.Add("Collar", core_header.Collar.ToString)
                HdrDic.Add("County", core_header.County.TrimEnd)
                HdrDic.Add("Location", core_header.Located.TrimEnd)
                HdrDic.Add("Quad", core_header.Quad.TrimEnd)
                HdrDic.Add("Driller", core_header.Driller.TrimEnd)
                HdrDic.Add("DrillDate", core_header.DrillDate.TrimEnd)
                HdrDic.Add("Comments", core_header.Comment.TrimEnd)
                'The above reads all of the header, now we need to look at each line of data
                'We need to add columns so we can fill them with data.
                Dim QutLst As String = ""
                ' The first pass only sums the quality values, to decide which optional columns to
                ' create. Seek then returns to BgnRec so that the second pass reads the same
                ' records into rows.
                Dim BgnRec As Integer = Seek(FilRef)
                For RecIdx As Integer = 1 To core_header.Items
                    FileGet(FilRef, record)
                    QutLst &= record.Qtype.Trim
                    MoiSum += record.Moist
                    AshSum += record.Ash
                    SulSum += record.Sulf
                    BtuSum += record.Btu
                    NpSum += record.Np
                    PaSum += record.Pa
                    SdiSum += record.Sdi
                Next
                'Now we set the read pointer back to the beginning of the record data
                'and quality type, moisture, ash, sulfur btu, np, pa and sdi go on the fly
                Seek(FilRef, BgnRec)
                Dim ColLin As String = "Code¦Description¦Thick¦Depth¦Elevation¦Strata¦Comment"
                If QutLst.IsValid Then ColLin &= "¦QualType"
                ' A column appears only when its sum over all records is above zero. For example,
                ' Ash values 0, 4.2 and 0 sum to 4.2, which adds Ash, while Moisture values that
                ' are all 0 omit that column.
                If MoiSum > 0 Then ColLin &= "¦Moisture"
                If AshSum > 0 Then ColLin &= "¦Ash"
                If SulSum > 0 Then ColLin &= "¦Sulfur"
                If BtuSum > 0 Then ColLin &= "¦BTU"
                If NpSum > 0 Then ColLin &= "¦NP"
                If PaSum > 0 Then ColLin &= "¦PA"
                If SdiSum > 0 Then ColLin &= "¦SDI"
                ColLin &= "¦*"
                Dim ColLst As New List(Of String)(ColLin.Split("¦".ToCharArray))
                Dim ColPrt As String
                For Each ColPrt In ColLst
                    ' Every column is String, so Thick, Depth and Elevation are stored as text
                    ' here, unlike the Double columns of GetBoreData.
                    HolDat.Columns.Add(ColPrt, GetType(String))
                Next
                For RecIdx As Integer = 1 To core_header.Items
                    FileGet(FilRef, record)
                    Dim HolRcd As DataRow = HolDat.NewRow
                    HolRcd("Code") = record.Tcd.Trim
                    HolRcd("Description") = record.Des.Trim
                    HolRcd("Thick") = record.Thk.ToString.ToDouble
                    HolRcd("Depth") = record.Dep.ToString.ToDouble
                    HolRcd("Elevation") = record.Elv.ToString.ToDouble
                    HolRcd("Strata") = record.ISeam.Trim
                    HolRcd("Comment") = record.Comm.Trim
                    If HolDat.Columns.Contains("QualType") Then HolRcd("QualType") = record.Qtype.Trim
                    If HolDat.Columns.Contains("Moisture") Then HolRcd("Moisture") = record.Moist.ToString
                    If HolDat.Columns.Contains("Ash") Then HolRcd("Ash") = record.Ash.ToString
                    If HolDat.Columns.Contains("Sulfur") Then HolRcd("Sulfur") = record.Sulf.ToString
                    If HolDat.Columns.Contains("BTU") Then HolRcd("BTU") = record.Btu.ToString
                    If HolDat.Columns.Contains("NP") Then HolRcd("NP") = record.Np.ToString
                    If HolDat.Columns.Contains("PA") Then HolRcd("PA") = record.Pa.ToString
                    If HolDat.Columns.Contains("SDI") Then HolRcd("SDI") = record.Sdi.ToString
                    ' The * column holds the record's Mark value only while reading. It is removed
                    ' after the Select, so callers never see it.
                    HolRcd("*") = record.Mark.ToString
                    HolDat.Rows.Add(HolRcd)
                Next
                Finally
                    ' Finally releases the file number even when a FileGet fails partway, though
                    ' the exception still propagates and RetVal stays False.
                    FileClose(FilRef)
                End Try
                RetVal = True
            Case "3.0"
                Using StmRea As New StreamReader(FilNam, System.Text.Encoding.Default)
                    Dim FilLin As String
                    Dim NamLst() As String
                    'These seem to be identified but not used in MapWorks
                    Dim Descrip As String = StmRea.ReadLine
                    Dim DenDesc As String = StmRea.ReadLine
                    Dim HdrLns As Integer = StmRea.ReadLine
                    For HldIdx As Integer = 1 To HdrLns
                        FilLin = StmRea.ReadLine
                        NamLst = FilLin.Split("¦".ToCharArray)
                        HdrDic.Add(NamLst(0), NamLst(1))
                    Next
                    ' Counts come in the order CoreProWrite writes them: the row count first, then
                    ' the column count. Each row line must hold at least RecCnt fields.
                    Dim HldCnt As Integer = StmRea.ReadLine
                    Dim RecCnt As Integer = StmRea.ReadLine
                    FilLin = StmRea.ReadLine
                    Dim ColLst As New List(Of String)(FilLin.Split("¦".ToCharArray))
                    Dim ColNam As String
                    For Each ColNam In ColLst
                        HolDat.Columns.Add(ColNam, GetType(String))
                    Next
                    For HldIdx As Integer = 1 To HldCnt
                        FilLin = StmRea.ReadLine
                        NamLst = FilLin.Split("¦".ToCharArray)
                        Dim HolRcd As DataRow = HolDat.NewRow
                        For RecIdx As Integer = 1 To RecCnt
                            HolRcd(RecIdx - 1) = NamLst(RecIdx - 1)
                        Next
                        HolDat.Rows.Add(HolRcd)
                    Next
                    ' Renames a Stata column to Strata only when no Strata column exists, so
                    ' adding the name can never collide with an existing column.
                    If HolDat.Columns.Contains("Stata") Then
                        If Not HolDat.Columns.Contains("Strata") Then
                            'Older header version bug correction
                            HolDat.Columns("Stata").ColumnName = "Strata"
                        End If
                    End If
                    StmRea.Close()
                    RetVal = True
                End Using
        End Select
        ' Applies to both versions, and to 3.0 files that were saved with a * column.
        If HolDat.Columns.Contains("*") Then HolDat.Columns.Remove("*")
        Return RetVal
    End Function

    ''' <summary>
    ''' Always writes the 3.0 text layout that CoreProRead parses, whatever version was read in.
    ''' With MakBak set, an existing file is first copied to a .bak file of the same name, replacing
    ''' any earlier backup.
    ''' </summary>
    Public Function CoreProWrite(ByVal FilNam As String, ByVal HdrDic As Dictionary(Of String, String),
                                 ByVal HolDat As DataTable, Optional ByVal MakBak As Boolean = False) As Boolean
        Dim RetVal As Boolean = False
        If MakBak = True Then
            If File.Exists(FilNam) Then
                Dim BakNam As String = Path.ChangeExtension(FilNam, ".bak")
                File.Delete(BakNam)
                File.Copy(FilNam, BakNam)
            End If
        End If
        Using StmWrt As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
            StmWrt.WriteLine("VERSION:")
            StmWrt.WriteLine("3.0")
            StmWrt.WriteLine(HdrDic.Count.ToString)
            For Each CorKvp As KeyValuePair(Of String, String) In HdrDic
                StmWrt.WriteLine(CorKvp.Key & "¦" & CorKvp.Value)
            Next
            StmWrt.WriteLine(HolDat.Rows.Count.ToString)
            StmWrt.WriteLine(HolDat.Columns.Count.ToString)
            Dim ColDat As String = ""
            For Each ColCol As DataColumn In HolDat.Columns
                ColDat &= IIf(ColDat.Length > 0, "¦", "")
                ColDat &= ColCol.ColumnName
            Next
            StmWrt.WriteLine(ColDat)
            For Each HolRec As DataRow In HolDat.Rows
                Dim RowDat As String = ""
                For Each ItmObj As Object In HolRec.ItemArray
                    Dim ItmStr As String = ""
                    ' Values are converted to text implicitly, and DBNull becomes an empty field.
                    ' Because fields are joined with ¦, a value containing ¦ would shift the
                    ' columns after it when read back.
                    If IsDBNull(ItmObj) = False Then ItmStr = ItmObj
                    RowDat &= IIf(RowDat.Length > 0, "¦", "")
                    RowDat &= ItmStr
                Next
                StmWrt.WriteLine(RowDat)
            Next
            StmWrt.Close()
            RetVal = True
        End Using
        Return RetVal
    End Function

    Public Function StrataTableGet(ByVal FilNam As String) As DataTable
        Dim StrDat As New DataTable
        StrDat.TableName = "Strata"
        StrDat.Columns.Add("Code", GetType(String))
        StrDat.Columns.Add("Strata", GetType(String))
        StrDat.Columns.Add("Fill", GetType(String))
        StrDat.Columns.Add("Color", GetType(String))
        StrDat.Columns.Add("Scale", GetType(Single))
        StrDat.Columns.Add("Angle", GetType(String))
        StrDat.Columns.Add("Layer", GetType(String))
        StrDat.Columns.Add("Material", GetType(String))
        StrDat.Columns.Add("Highlight", GetType(String))
        If File.Exists(FilNam) = True Then
            Using StmRea As New StreamReader(FilNam, System.Text.Encoding.Default)
                Dim StrLin As String
                Dim StrArr() As String
                Dim StrRow As DataRow
                Dim PrtIdx As Integer
                Dim FilHdr As String = StmRea.ReadLine
                Dim StrCnt As Integer = StmRea.ReadLine
                For StrIdx As Integer = 1 To StrCnt
                    StrLin = StmRea.ReadLine
                    StrArr = StrLin.Split("¦".ToCharArray)
                    StrRow = StrDat.NewRow
                    For PrtIdx = 1 To StrDat.Columns.Count
                        Try
                            ' A line with fewer than nine fields raises an index error here, which
                            ' is swallowed, so the trailing columns stay DBNull.
                            StrRow(PrtIdx - 1) = StrArr(PrtIdx - 1)
                        Catch ex As Exception
                            'We are ignoring missing data fields
                        End Try
                    Next
                    ' When the header starts with this legacy prefix, Scale is multiplied by 10
                    ' (0.5 becomes 5). The header that StrataTablePut writes does not start with
                    ' it, so files saved there are loaded without rescaling.
                    If FilHdr.StartsWith("CorePro") = True Then
                        StrRow("Scale") = StrRow("Scale") * 10.0
                    End If
                    StrDat.Rows.Add(StrRow)
                Next
                StmRea.Close()
            End Using
        End If
        Return StrDat
    End Function

    'Create a new and empty Strata Table
    Public Function StrataTableNew() As DataTable
        Dim StrDat As New DataTable
        StrDat.TableName = "Strata"
        StrDat.Columns.Add("Code", GetType(String))
        StrDat.Columns.Add("Strata", GetType(String))
        StrDat.Columns.Add("Fill", GetType(String))
        StrDat.Columns.Add("Color", GetType(Long))
        StrDat.Columns.Add("Scale", GetType(Single))
        StrDat.Columns.Add("Angle", GetType(Short))
        StrDat.Columns.Add("Layer", GetType(String))
        StrDat.Columns.Add("Material", GetType(String))
        StrDat.Columns.Add("Highlight", GetType(String))
        Return StrDat
    End Function

    'Write Strata Table
    Public Sub StrataTablePut(ByVal FilNam As String, ByVal DatTbl As DataTable)
        ' Writes no column-name line, so the table's column order must match the nine columns
        ' StrataTableGet assigns by position. The header line written here also keeps the Scale
        ' values from being multiplied by 10 when read back.
        Using StmWrt As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
            StmWrt.WriteLine("MapWorks Strata Table 3.0")
            StmWrt.WriteLine(DatTbl.Rows.Count.ToString)
            For Each StrRow As DataRow In DatTbl.Rows
                Dim HolVal As String = ""
                For Each ValObj As Object In StrRow.ItemArray
                    Dim ItmVal As String = ""
                    If IsDBNull(ValObj) = False Then ItmVal = ValObj
                    HolVal &= IIf(HolVal.Length > 0, "¦", "")
                    HolVal &= ItmVal
                Next
                StmWrt.WriteLine(HolVal)
            Next
            StmWrt.Close()
        End Using
    End Sub

End Module
