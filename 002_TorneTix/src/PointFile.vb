' Reads survey points from many file formats into one list of SurveyPoint objects and writes that
' list back out in others. Import picks a reader from the file extension alone. Every reader
' builds SurveyPoint objects, widens six running bound fields through UpdateExtents and appends to
' the shared point list, which Extents turns into a 3D box. Export picks a writer from the
' extension in the same way and walks the same list, so points imported from one format can be
' written to another. The private structures at the end fix the byte layouts that FileGet and
' FilePut use for the .CR5 and .CRD formats.
Imports System.IO
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenDataTable
Imports DotNetSupp
Imports System.Xml
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' This class handles the many different formats for storing point files.
''' </summary>
Public Class PointFile

    Private _CreNam As String = ""
    ''' <summary>
    ''' The ASCII name of the creator/source for the file.
    ''' </summary>
    Public Property Creator As String
        Get
            Return _CreNam
        End Get
        Set(value As String)
            _CreNam = value
        End Set
    End Property

    ''' <summary>
    ''' Field initialisers run when the object is created, so DateTime defaults to the moment of
    ''' construction, not to the time a file is imported or exported.
    ''' </summary>
    Private _DatTim As DateTime = Now
    Public Property DateTime As DateTime
        Get
            Return _DatTim
        End Get
        Set(value As DateTime)
            _DatTim = value
        End Set
    End Property

    Private _DesStr As String = ""
    ''' <summary>
    ''' The ASCII description of the file or its source.
    ''' </summary>
    Public Property Description As String
        Get
            Return _DesStr
        End Get
        Set(value As String)
            _DesStr = value
        End Set
    End Property

    ''' <summary>
    ''' Built on each read from the six running bound fields, which UpdateExtents widens as points
    ''' are added. Before any point arrives, the minimum corner is still at Double.MaxValue and the
    ''' maximum corner at Double.MinValue. The bounds only ever widen, and assigning a new list
    ''' through SurveyPoints leaves them as they were, so they reflect every point imported so far
    ''' rather than whatever list is current.
    ''' </summary>
    Public ReadOnly Property Extents As Extents3d
        Get
            Dim Ptmin As New Point3d(_MinEas, _MinNor, _MinElv)
            Dim Ptmax As New Point3d(_MaxEas, _MaxNor, _MaxElv)
            Dim Result As New Extents3d(Ptmin, Ptmax)
            Return Result
        End Get
    End Property

    ''' <summary>
    ''' The one list that every Import reader appends to and every Export writer walks. The
    ''' SurveyPoints getter returns this same List object, so changes a caller makes through it are
    ''' what Export later writes.
    ''' </summary>
    Private _PntLst As New List(Of SurveyPoint)
    Public Property SurveyPoints As List(Of SurveyPoint)
        Get
            Return _PntLst
        End Get
        Set(value As List(Of SurveyPoint))
            _PntLst = value
        End Set
    End Property

    ''' <summary>
    ''' Stays False until an Import branch finishes, and nothing here sets it back. For .CRDB it is
    ''' set only when the Coordinates table exists, and for .XLSX only when the north and east
    ''' columns are found and rows remain. Every other listed extension sets it after its reader
    ''' runs, even when no point was read, for example a .CGO file whose signature does not match.
    ''' </summary>
    Private _ValFil As Boolean = False
    Public ReadOnly Property IsValid As Boolean
        Get
            Return _ValFil
        End Get
    End Property

    ''' <summary>
    ''' Needs no arguments because every field already has its starting value from its initialiser;
    ''' the point list is filled later by Import or assigned through SurveyPoints.
    ''' </summary>
    Public Sub New()

    End Sub

#Disable Warning IDE1006 ' Naming Styles
    Private _HorUni As Integer = 0
#Enable Warning IDE1006 ' Naming Styles

#Disable Warning IDE1006 ' Naming Styles
    ''' <summary>
    ''' The minimums start at Double.MaxValue and the maximums at Double.MinValue, so the first
    ''' point given to UpdateExtents replaces all six. For example, a first point at easting 500
    ''' sets both _MinEas and _MaxEas to 500.
    ''' </summary>
    Private _MinEas As Double = Double.MaxValue
#Enable Warning IDE1006 ' Naming Styles

#Disable Warning IDE1006 ' Naming Styles
    Private _MinNor As Double = Double.MaxValue
#Enable Warning IDE1006 ' Naming Styles

#Disable Warning IDE1006 ' Naming Styles
    Private _MinElv As Double = Double.MaxValue
#Enable Warning IDE1006 ' Naming Styles

#Disable Warning IDE1006 ' Naming Styles
    Private _MaxEas As Double = Double.MinValue
#Enable Warning IDE1006 ' Naming Styles

#Disable Warning IDE1006 ' Naming Styles
    Private _MaxNor As Double = Double.MinValue
#Enable Warning IDE1006 ' Naming Styles

#Disable Warning IDE1006 ' Naming Styles
    Private _MaxElv As Double = Double.MinValue
#Enable Warning IDE1006 ' Naming Styles

    Private _PrjCod As String = ""
    Public Property ProjectCode As String
        Get
            Return _PrjCod
        End Get
        Set(value As String)
            _PrjCod = value
        End Set
    End Property

    ''' <summary>
    ''' This reads the file named in the argument and formats it into the internal 
    ''' point list.
    ''' </summary>
    ''' <param name="FilNam"></param>
    Public Sub Import(FilNam As String)
        ' The extension alone picks the reader, matched case-insensitively; the first matching
        ' Case wins, and an extension not listed here adds nothing and leaves IsValid unchanged.
        ' Every reader appends to the current point list and widens the current extents, so
        ' importing twice accumulates both files. A .CSV whose first line names the point,
        ' northing and easting columns skips this first Case and goes to the header-aware .CSV
        ' reader below; any other .CSV is read here.
        Select Case Path.GetExtension(FilNam).ToUpper
            Case ".ASC", ".TXT", If(CsvHeader(FilNam), "", ".CSV")
                ' The column layout comes from the registry, defaults to P,N,E,Z,D, and is
                ' upper-cased so the letter lookups below match. The layout string is split by
                ' whatever SplitChar returns for it, while the data lines themselves are always
                ' split on commas.
                Dim FmtStr As String = GenRegistry.RegGetValue("MapWorks", "AppPntSet", "TxtFmt", "P,N,E,Z,D").ToString.ToUpper
                Dim FmtLst As New List(Of String)(FmtStr.Split(SplitChar(FmtStr)))
                Using FilRdr As New StreamReader(FilNam, System.Text.Encoding.Default)
                    Dim ImpLst As List(Of String)
                    Dim ImpLin As String
                    Dim ImpPnt As SurveyPoint
                    While FilRdr.Peek() >= 0
                        ImpLin = FilRdr.ReadLine.Trim
                        ImpLst = New List(Of String)(ImpLin.Split(","))
                        ' Lines too short to hold the northing and easting fields, or whose
                        ' northing or easting field is not a number, are skipped, which also drops
                        ' blank and header-like lines.
                        If ImpLst.Count > Math.Max(FmtLst.IndexOf("N"), FmtLst.IndexOf("E")) AndAlso IsNumeric(ImpLst(FmtLst.IndexOf("N")).Trim) AndAlso IsNumeric(ImpLst(FmtLst.IndexOf("E")).Trim) Then
                            ImpPnt = New SurveyPoint
                            With ImpPnt
                                .Point = ImpLst(FmtLst.IndexOf("P")).Trim
                                .Northing = ToDouble(ImpLst(FmtLst.IndexOf("N")).Trim)
                                .Easting = ToDouble(ImpLst(FmtLst.IndexOf("E")).Trim)
                                .Elevation = ToDouble(ImpLst(FmtLst.IndexOf("Z")).Trim)
                                ' A description is read only when the format lists exactly five
                                ' fields and the line reaches the description field; otherwise it
                                ' stays empty.
                                If FmtLst.Count = 5 AndAlso ImpLst.Count > FmtLst.IndexOf("D") Then
                                    .RawDescription = ImpLst(FmtLst.IndexOf("D")).Trim
                                End If
                            End With
                            ' UpdateExtents reads X as easting, Y as northing and Z as elevation
                            ' from the point's Location, so the bounds are widened before the
                            ' point joins the list; every reader ends with these same two calls.
                            UpdateExtents(ImpPnt.Location)
                            _PntLst.Add(ImpPnt)
                        End If
                    End While
                    FilRdr.Close()
                End Using
                ' Set once the whole file has been read, even when no line passed the test above.
                _ValFil = True
            Case ".AUF"

                Using FilRdr As New StreamReader(FilNam, System.Text.Encoding.Default)
                    Dim LinStr As String
                    Dim ImpLst As List(Of String)
                    Dim ImpPnt As SurveyPoint
                    While FilRdr.Peek() >= 0
                        ' Tabs are turned into commas so that tab-separated and comma-separated
                        ' lines split alike. Unlike the .ASC/.TXT reader, no registry layout is
                        ' consulted: the fields are always point, northing, easting, elevation,
                        ' then an optional description. Lines that GenStrings.IsValid rejects are
                        ' skipped.
                        LinStr = FilRdr.ReadLine.Trim().Replace(vbTab, ",")
                        If GenStrings.IsValid(LinStr) Then
                            ImpLst = New List(Of String)(LinStr.Split(","))
                            ImpPnt = New SurveyPoint
                            With ImpPnt
                                .Point = ImpLst.Item(0).Trim
                                .Northing = ToDouble(ImpLst.Item(1).Trim())
                                .Easting = ToDouble(ImpLst.Item(2).Trim())
                                .Elevation = ToDouble(ImpLst.Item(3).Trim())
                                ' The description is taken only when the line has exactly five
                                ' fields; a line with six or more gets an empty description rather
                                ' than its fifth field.
                                If ImpLst.Count = 5 Then
                                    .RawDescription = ImpLst.Item(4).Trim
                                Else
                                    .RawDescription = ""
                                End If
                            End With
                            UpdateExtents(ImpPnt.Location)
                            _PntLst.Add(ImpPnt)
                        End If
                    End While
                    FilRdr.Close()
                End Using
                _ValFil = True
            Case ".CAL"
                ' The whole file is loaded first, each line trimmed, so that a closing sentinel
                ' record can be appended after the last real line.
                Dim FilLst As New List(Of String)
                Using FilRdr As New StreamReader(FilNam, System.Text.Encoding.Default)
                    While FilRdr.Peek() >= 0
                        Dim LinStr As String = FilRdr.ReadLine().Trim
                        FilLst.Add(LinStr)
                    End While
                    FilRdr.Close()
                End Using
                ' DO:END carries the value END, which forces the flush test below, so the last
                ' point in the file is stored even though no later record repeats one of its keys.
                ' The key DO itself fills no field.
                FilLst.Add("DO:END")
                ' These strings collect the fields of the point being assembled; each is cleared
                ' as soon as its value is copied into a stored point.
                Dim NamStr As String = "", NorStr As String = "", EasStr As String = "", ElvStr As String = "", DesStr As String = ""
                Dim CalStr As String = "", CalFlg As String = "", CalCod As String = "", VrtFlg As String = ""
                ' HldLst holds the keys seen since the last flush, and a key turning up a second
                ' time marks the start of the next point. Example: PN:1, YY:100, XX:200, ZZ:5,
                ' PN:2 stores point 1 when the second PN arrives.
                Dim HldLst As New List(Of String)
                ' Records whose upper-cased key is one of these four are ignored outright: they
                ' fill no field, cause no flush and are not added to HldLst.
                Dim IgnCal As New List(Of String) From {"DT", "ID", "PR", "VR"}
                For Ix As Integer = 0 To FilLst.Count - 1
                    Dim DatRcd As String = FilLst(Ix)
                    'No Flagging System to worry about for Prolines
                    If Not DatRcd.Equals("AC:PR") AndAlso DatRcd.Contains(":") Then
                        ' Only the first two colon-separated parts are used, so a value that
                        ' itself contains a colon is cut short there; for example, DE:A:B gives
                        ' the description A.
                        Dim DatFld As New List(Of String)((DatRcd).Split(":"))
                        Dim FldKey As String = DatFld(0)
                        Dim FldVal As String = DatFld(1)
                        ' The ignore test upper-cases the key, but HldLst and the Select Case
                        ' below compare it as written, so only upper-case keys fill fields.
                        If Not IgnCal.Contains(FldKey.ToUpper) Then
                            If HldLst.Contains(FldKey) OrElse FldVal = "END" Then
                                ' A point is stored only when both a northing and an easting have
                                ' been collected. If either is missing, nothing is stored and the
                                ' collected strings are not cleared; the next point's records
                                ' overwrite them one by one.
                                If GenStrings.IsValid(NorStr) AndAlso GenStrings.IsValid(EasStr) Then
                                    Dim ExtPnt As New SurveyPoint With {.Point = NamStr.Trim}
                                    NamStr = ""
                                    ExtPnt.Northing = ToDouble(NorStr)
                                    NorStr = ""
                                    ExtPnt.Easting = ToDouble(EasStr)
                                    EasStr = ""
                                    ExtPnt.Elevation = ToDouble(ElvStr)
                                    ElvStr = ""
                                    ExtPnt.RawDescription = DesStr.Trim
                                    DesStr = ""
                                    ' The four code records are carried on the point as an
                                    ' Extended dictionary keyed AC, FE, FG and GM. Each entry is
                                    ' an empty string when the point had no such record.
                                    Dim ExtDic As New Dictionary(Of String, String)
                                    ExtDic.Add("AC", CalStr)
                                    CalStr = ""
                                    ExtDic.Add("FE", CalFlg)
                                    CalFlg = ""
                                    ExtDic.Add("FG", CalCod)
                                    CalCod = ""
                                    ExtDic.Add("GM", VrtFlg)
                                    VrtFlg = ""
                                    ExtPnt.Extended = ExtDic
                                    UpdateExtents(ExtPnt.Location)
                                    _PntLst.Add(ExtPnt)
                                End If
                                HldLst.Clear()
                            End If
                            ' YC and YY both set the northing, XC and XX the easting, ZC and ZZ
                            ' the elevation, and DE and PD the description. When both forms appear
                            ' in one point, the later record wins.
                            Select Case FldKey
                                Case "AC"
                                    CalStr = FldVal.Trim
                                Case "FE"
                                    CalFlg = FldVal.Trim
                                Case "FG"
                                    CalCod = FldVal.Trim
                                Case "GM"
                                    VrtFlg = FldVal.Trim
                                Case "PN"
                                    NamStr = FldVal.Trim
                                Case "YC", "YY"
                                    NorStr = FldVal.Trim
                                Case "XC", "XX"
                                    EasStr = FldVal.Trim
                                Case "ZC", "ZZ"
                                    ElvStr = FldVal.Trim
                                Case "DE"
                                    DesStr = FldVal.Trim
                                Case "PD"
                                    DesStr = FldVal.Trim
                            End Select
                            ' The key is added after the flush, so the record that triggered the
                            ' flush becomes the first held field of the next point and its value
                            ' is not lost.
                            HldLst.Add(FldKey)
                        End If
                    End If
                Next
                _ValFil = True
            Case ".CGO"

                ' This reader uses the VB file-number functions in Binary mode, where Seek
                ' positions count from 1 and FileGet reads each variable in its native size.
                Dim FilNum As Integer = FreeFile()
                FileOpen(FilNum, FilNam, Microsoft.VisualBasic.OpenMode.Binary)
                Dim SigStr As String = InputString(FilNum, 12)
                ' Points are read only when the first twelve characters match this signature
                ' exactly. On a mismatch the file is closed with no points, and IsValid still
                ' becomes True.
                If SigStr = "CTCOGO 1.00D" Then
                    Seek(FilNum, 28)
                    Dim TimStr As String = InputString(FilNum, 10)
                    Seek(FilNum, 83)
                    Dim DatStr As String = InputString(FilNum, 5)
                    Dim CgoTim As String = InputString(FilNum, 10)
                    Dim PntNum As Integer, NorNum As Double, EasNum As Double, ElvNum As Single
                    Dim DesStr As String, TypStr As String
                    ' Point records start at byte 411. Each is read as an Integer point number,
                    ' northing and easting as Doubles, a Single elevation, then 16 and 1
                    ' characters, which is 41 bytes per record. The loop ends once the position
                    ' reaches the file length.
                    Seek(FilNum, 411)
                    Dim ExtPnt As SurveyPoint
                    Do
                        FileGet(FilNum, PntNum)
                        FileGet(FilNum, NorNum)
                        FileGet(FilNum, EasNum)
                        FileGet(FilNum, ElvNum)
                        DesStr = InputString(FilNum, 16)
                        TypStr = InputString(FilNum, 1)
                        ' A record whose northing or easting is not above -9999999999999 is
                        ' skipped. Its bytes have already been read, so the next record still
                        ' lines up.
                        If NorNum > -9999999999999 And EasNum > -9999999999999 Then
                            ExtPnt = New SurveyPoint
                            ' Format with the pattern 0 writes the integer as plain digits, so
                            ' point number 42 becomes the name 42.
                            ExtPnt.Point = Format(PntNum, "0")
                            ExtPnt.Northing = NorNum
                            ExtPnt.Easting = EasNum
                            ExtPnt.Elevation = ElvNum
                            ExtPnt.RawDescription = DesStr.Trim
                            UpdateExtents(ExtPnt.Location)
                            _PntLst.Add(ExtPnt)
                        End If
                    Loop Until Seek(FilNum) >= LOF(FilNum)
                End If
                FileClose(FilNum)
                _ValFil = True
            Case ".CGX"

                'Point Editor will import from Microsoft Access
                Dim TmpNam As String = Path.GetTempPath & "tempfile.mdb"
                ' The table is read from a copy in the temp folder, not from the original file.
                ' The copy is deleted only after the read finishes; one left by a failed read is
                ' overwritten by the next.
                File.Copy(FilNam, TmpNam, True)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading Point Table ...", False)
                ' The COORDS table's Name, North, East, Elev and Desc columns are assigned through
                ' implicit conversion. Unlike the .MDB reader, this reader checks no column for
                ' DBNull first.
                Dim PntTbl As DataTable = AppSupport.DbGetDataTable(TmpNam, "COORDS")
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading Point Table ... Done.", True)
                If PntTbl.Rows.Count > 0 Then
                    For Ix As Integer = 0 To PntTbl.Rows.Count - 1
                        Dim ConPnt As New SurveyPoint
                        With ConPnt
                            .Point = PntTbl.Rows(Ix).Item("Name")
                            .Northing = PntTbl.Rows(Ix).Item("North")
                            .Easting = PntTbl.Rows(Ix).Item("East")
                            .Elevation = PntTbl.Rows(Ix).Item("Elev")
                            .RawDescription = PntTbl.Rows(Ix).Item("Desc")
                        End With
                        UpdateExtents(ConPnt.Location)
                        _PntLst.Add(ConPnt)
                    Next
                End If
                File.Delete(TmpNam)
                _ValFil = True
            Case ".CR5"

                Dim TdsLst As Integer = 0
                Dim TDSHed As New TripodDataHeader
                Dim TDSPnt As New TripodDataRecord
                Dim FilNum As Integer = FreeFile()
                FileOpen(FilNum, FilNam, Microsoft.VisualBasic.OpenMode.Binary)
                ' FileGet fills the header structure from the first 38 bytes (fixed strings of 10
                ' and 20 bytes and two 4-byte Integers), which leaves the position at the first
                ' record.
                FileGet(FilNum, TDSHed)
                ' The bytes after the header, divided by the 45-byte record size, give the record
                ' count, and Int drops any partial trailing record. Example: a 938-byte file gives
                ' (938 - 38) / 45 = 20 records.
                TdsLst = Int((LOF(FilNum) - 38) / 45)
                For Ix As Integer = 0 To TdsLst - 1
                    FileGet(FilNum, TDSPnt)
                    ' A record whose point number is -1 is skipped; the next FileGet still moves
                    ' on to the following record.
                    If TDSPnt.Pnt <> -1 Then
                        Dim ExtPnt As New SurveyPoint
                        ExtPnt.Point = Format(TDSPnt.Pnt, "0")
                        ExtPnt.Northing = TDSPnt.Nor
                        ExtPnt.Easting = TDSPnt.Eas
                        ExtPnt.Elevation = TDSPnt.Elv
                        ExtPnt.RawDescription = StripTerminator(TDSPnt.Des).Trim
                        UpdateExtents(ExtPnt.Location)
                        _PntLst.Add(ExtPnt)
                    End If
                Next
                FileClose(FilNum)
                _ValFil = True

            Case ".CRD"
                ' CrdTyp stays True for the two fixed-record layouts below and turns False only
                ' for the third. The companion .vtt file is read afterwards only while it is True.
                Dim CrdTyp As Boolean = True
                Dim CrdNum As Integer = FreeFile()
                Dim HedCrd As New SurvCADDAlphaHeader
                Dim HedAph As New SurvCADDAlphaRecord
                FileOpen(CrdNum, FilNam, Microsoft.VisualBasic.OpenMode.Binary)
                Dim LofLen As Integer = LOF(CrdNum)
                Dim PntCnt As Integer
                'See if alpha point file
                If LofLen > Len(HedCrd) Then
                    Seek(CrdNum, 1)
                    FileGet(CrdNum, HedCrd)
                    Dim BytCnt As Integer = LofLen - Len(HedCrd)
                    Dim FilFmt As String = StripTerminator(HedCrd.FilFmt)
                    ' The alpha layout is chosen when the bytes after the header split evenly into
                    ' 66-byte records and the header's format string starts with New CRD Format.
                    ' Example: a 764-byte file leaves 660 bytes, which is 10 records.
                    If BytCnt Mod 66 = 0 And Left(FilFmt, 14) = "New CRD Format" Then
                        PntCnt = BytCnt / 66
                        For Ix As Integer = 0 To PntCnt - 1
                            FileGet(CrdNum, HedAph)
                            Dim LstExt As New SurveyPoint
                            With LstExt
                                .Point = StripTerminator(HedAph.Id)
                                .Northing = HedAph.Nor
                                .Easting = HedAph.Eas
                                .Elevation = HedAph.Elv
                                .RawDescription = StripTerminator(HedAph.Des).Trim
                            End With
                            UpdateExtents(LstExt.Location)
                            _PntLst.Add(LstExt)
                        Next
                    Else
                        ' Otherwise the first four bytes are reread as an Integer, and any value
                        ' other than 97 selects the numeric layout below.
                        Seek(CrdNum, 1)
                        Dim CalTst As Integer
                        FileGet(CrdNum, CalTst)
                        If CalTst <> 97 Then
                            Dim HedNum As New SurvCADDNumRecord
                            Seek(CrdNum, 1)
                            FileGet(CrdNum, HedNum)
                            ' Each numeric record is 56 bytes, and the first record-sized block
                            ' was just consumed as a header, hence the minus one. Example: a
                            ' 5600-byte file gives 5600 / 56 - 1 = 99 records.
                            PntCnt = LofLen / Len(HedNum) - 1
                            For Ix As Integer = 0 To PntCnt - 1
                                FileGet(CrdNum, HedNum)
                                ' Records with all three coordinates zero are skipped, but Ix
                                ' still counts them, so names follow record position: if record 3
                                ' is all zero, the next point stored is named 4.
                                If HedNum.Nor = 0 And HedNum.Eas = 0 And HedNum.Elv = 0 Then Continue For
                                Dim NumExt As New SurveyPoint
                                With NumExt
                                    .Point = Format(Ix + 1, "0")
                                    .Northing = HedNum.Nor
                                    .Easting = HedNum.Eas
                                    .Elevation = HedNum.Elv
                                    .RawDescription = StripTerminator(HedNum.Des).Trim
                                End With
                                UpdateExtents(NumExt.Location)
                                _PntLst.Add(NumExt)
                            Next
                        Else
                            CrdTyp = False
                            ' These reads step through the header of the third layout in order. Of
                            ' them, PntLen serves below as the record length and LstPnt as the
                            ' offset from which the record count is measured back.
                            Dim PntBeg As Integer, PntLen As Short, DirInd As Short, TmpInt As Integer
                            Dim LstPnt As Integer, DelPnt As Integer
                            Seek(CrdNum, 1)
                            FileGet(CrdNum, PntBeg)
                            FileGet(CrdNum, PntLen)
                            FileGet(CrdNum, DirInd)
                            FileGet(CrdNum, TmpInt)
                            FileGet(CrdNum, TmpInt)
                            FileGet(CrdNum, TmpInt)
                            FileGet(CrdNum, TmpInt)
                            FileGet(CrdNum, TmpInt)
                            FileGet(CrdNum, LstPnt)
                            FileGet(CrdNum, DelPnt)
                            FileGet(CrdNum, TmpInt)
                            Dim XFlg As String = ""
                            Dim BegByt As Short
                            ' Scans forward one byte at a time for the two characters XX. Each
                            ' pass reads two characters at the current position, then seeks back
                            ' to one byte past where that read began.
                            Do While XFlg <> "XX"
                                BegByt = Seek(CrdNum)
                                XFlg = InputString(CrdNum, 2)
                                BegByt += 1
                                Seek(CrdNum, BegByt)
                            Loop
                            ' After the scan, BegByt is one past the marker's first byte. Example:
                            ' with the marker at byte 200, PntLen 64 and LstPnt 902, BegByt
                            ' becomes 201 + 61 = 262, PntCnt is (902 - 262) / 64 = 10, and SrtByt
                            ' is 902 - 640 + 2 = 264.
                            BegByt += (PntLen - 2) - 1
                            PntCnt = (LstPnt - BegByt) / PntLen
                            Dim SrtByt As Short = LstPnt - (PntCnt * PntLen) + 2
                            Seek(CrdNum, SrtByt)
                            Dim RedCnt As Integer = 0
                            Dim EndFlg As Boolean = False
                            Do Until EndFlg
                                ' Each record opens with a seven-character point name. Once
                                ' trimmed, a name equal to the seven-character marker ends the
                                ' loop before PntCnt records are read.
                                Dim PntNum As String = InputString(CrdNum, 7).Trim
                                If PntNum = "ÿÿÿÿÿÿÿ" Then
                                    EndFlg = True
                                Else
                                    Dim NorFlt As Double, EasFlt As Double, ElvFlt As Double
                                    FileGet(1, NorFlt)
                                    FileGet(1, EasFlt)
                                    FileGet(1, ElvFlt)
                                    ' Elevations below -9999 are stored as 0.
                                    ElvFlt = IIf(ElvFlt < -9999, 0, ElvFlt)
                                    ' The description fills the rest of the record: PntLen less
                                    ' 31, which is the 7 name characters plus the 24 bytes of
                                    ' three Doubles. With PntLen 64, that leaves 33 characters.
                                    Dim Desc As String = InputString(CrdNum, PntLen - 31).Trim
                                    RedCnt += 1
                                    Dim LstExt As New SurveyPoint
                                    With LstExt
                                        .Point = PntNum
                                        .Northing = NorFlt
                                        .Easting = EasFlt
                                        .Elevation = ElvFlt
                                        .RawDescription = Desc.Trim
                                        UpdateExtents(.Location)
                                        _PntLst.Add(LstExt)
                                    End With
                                    ' Otherwise the loop stops once PntCnt records have been read.
                                    If RedCnt = PntCnt Then EndFlg = True
                                End If
                            Loop
                        End If
                    End If
                End If
                FileClose(CrdNum)
                If CrdTyp Then
                    ' For the two fixed layouts, a file with the same path and a .vtt extension,
                    ' if present, supplies extended attributes for points already in the list,
                    ' matched by name.
                    Dim VtfNam As String = Path.ChangeExtension(FilNam, ".vtt")
                    If File.Exists(VtfNam) Then
                        Using FilPtr As New StreamReader(VtfNam, System.Text.Encoding.Default)
                            Dim RecTag As String = "", RecPnt As String = ""
                            Dim RecNam As String, RecVal As String, RecPtr As Integer
                            Dim RecDic As New Dictionary(Of String, String)
                            Do While FilPtr.Peek >= 0
                                Dim FilLin As String = FilPtr.ReadLine
                                'Is this a new record??
                                If FilLin.StartsWith("PT_ID:") Then
                                    FilLin = StripDouble(FilLin)
                                    'Insert the previous point if valid
                                    If RecPnt.Length > 0 Then
                                        ' Attributes gathered for a record whose name starts with
                                        ' RANGEPTS are discarded rather than attached.
                                        If RecPnt.StartsWith("RANGEPTS") Then
                                            RecDic.Clear()
                                        Else
                                            ' PointList.IndexOf searches the whole list, including
                                            ' points from earlier imports, and the attributes of a
                                            ' name that is not found are dropped. A copy of RecDic
                                            ' is attached because RecDic is cleared and refilled
                                            ' for the next record.
                                            RecPtr = PointList.IndexOf(_PntLst, RecPnt)
                                            If RecPtr > -1 Then
                                                _PntLst(RecPtr).Extended = New Dictionary(Of String, String)(RecDic)
                                            End If
                                            RecDic.Clear()
                                        End If
                                    End If
                                    ' RecPnt is the first part returned by SplitFirst, less its
                                    ' six-character PT_ID: prefix. RecTag is the text after the
                                    ' last colon of the last part, upper-cased and with .GIS
                                    ' removed. The record's attribute lines follow until the next
                                    ' PT_ID: line.
                                    RecPnt = SplitFirst(FilLin, "").Substring(6)
                                    RecTag = SplitLast(SplitLast(FilLin, ""), ":").ToUpper.Replace(".GIS", "")
                                Else
                                    ' Any other line is a name,value pair split at the first
                                    ' comma, so the value may itself hold commas. A line with no
                                    ' comma makes Substring fail.
                                    Dim SepPtr As Integer = FilLin.IndexOf(",")
                                    RecNam = FilLin.Substring(0, SepPtr)
                                    RecVal = FilLin.Substring(SepPtr + 1)
                                    ' A name that already starts with the tag and an underscore
                                    ' loses that prefix, and every key becomes VTT-tag|name.
                                    ' Example: tag POLE and name POLE_HEIGHT give VTT-POLE|HEIGHT.
                                    ' A name repeated within one record makes Dictionary.Add
                                    ' throw.
                                    If RecNam.ToUpper.StartsWith(RecTag.ToUpper & "_") Then RecNam = RecNam.Substring(RecTag.Length + 1)
                                    RecNam = "VTT-" & RecTag & "|" & RecNam
                                    RecDic.Add(RecNam, RecVal)
                                End If
                            Loop
                            ' The last record has no later PT_ID: line to trigger its attachment,
                            ' so it is attached here after the loop.
                            If RecPnt.Length > 0 Then
                                RecPtr = PointList.IndexOf(_PntLst, RecPnt)
                                If RecPtr > -1 Then
                                    _PntLst.Item(RecPtr).Extended = New Dictionary(Of String, String)(RecDic)
                                End If
                                RecDic.Clear()
                            End If
                            FilPtr.Close()
                        End Using
                    End If
                End If
                _ValFil = True
            Case ".CRDB"
                Dim TblNam As String = "Coordinates"
                ' Only a table named Coordinates is read from the DataSet that
                ' ComSqlLite.GetSqlDataSet returns. When that table is absent, nothing is added
                ' and IsValid keeps its previous value.
                Dim PntSet As DataSet = ComSqlLite.GetSqlDataSet(FilNam)
                If PntSet.Tables.Contains(TblNam) Then
                    Dim PntTbl As DataTable = PntSet.Tables(TblNam)
                    For Each PntRow As DataRow In PntTbl.Rows
                        Dim ExtPnt As New SurveyPoint
                        With ExtPnt
                            .Point = PntRow.Item("P")
                            .Northing = PntRow.Item("N")
                            .Easting = PntRow.Item("E")
                            ' Elevation is copied only when Z is above -32767; otherwise the point
                            ' keeps the elevation that a new SurveyPoint starts with.
                            If PntRow.Item("Z") > -32767 Then .Elevation = PntRow.Item("Z")
                            .RawDescription = PntRow.Item("D")
                        End With
                        UpdateExtents(ExtPnt.Location)
                        _PntLst.Add(ExtPnt)
                    Next
                    _ValFil = True
                End If

            Case ".CSV"
                Dim CsvImp As New DataTable
                ' Only .CSV files with a header reach this Case, since the first Case takes every
                ' .CSV for which CsvHeader is False. A FindColumn result of -1 is treated as not
                ' found.
                LoadCSV(CsvImp, FilNam)
                Dim PntFld As Integer = FindColumn(CsvImp, "P")
                Dim NorFld As Integer = FindColumn(CsvImp, "NOR")
                Dim EasFld As Integer = FindColumn(CsvImp, "EAS")
                Dim EleFld As Integer = FindColumn(CsvImp, "ELE")
                Dim DesFld As Integer = FindColumn(CsvImp, "DES")
                ' Point, northing and easting columns are all required, while elevation and
                ' description are optional. A missing optional column keeps index -1, which no
                ' column index ever equals.
                If PntFld > -1 AndAlso NorFld > -1 AndAlso EasFld > -1 Then
                    For Each PntRow As DataRow In CsvImp.Rows
                        Dim ExtPnt As New SurveyPoint
                        Dim ExtDic As New Dictionary(Of String, String)
                        ' Each column is routed by its index. Every column other than the five
                        ' recognised ones is kept in Extended under its header name, with the
                        ' untrimmed cell text.
                        For Ix As Integer = 0 To CsvImp.Columns.Count - 1
                            If Ix = PntFld Then
                                ExtPnt.Point = PntRow(Ix).ToString.Trim
                            ElseIf Ix = NorFld Then
                                ExtPnt.Northing = ToDouble(PntRow(Ix).ToString.Trim)
                            ElseIf Ix = EasFld Then
                                ExtPnt.Easting = ToDouble(PntRow(Ix).ToString.Trim)
                            ElseIf Ix = EleFld Then
                                ExtPnt.Elevation = ToDouble(PntRow(Ix).ToString.Trim)
                            ElseIf Ix = DesFld Then
                                ExtPnt.RawDescription = PntRow(Ix).ToString.Trim
                            Else
                                ExtDic.Add(CsvImp.Columns.Item(Ix).ColumnName, PntRow(Ix).ToString)
                            End If
                        Next
                        ' A row with no extra columns leaves the point's Extended value untouched
                        ' rather than assigning an empty dictionary.
                        If ExtDic.Count > 0 Then ExtPnt.Extended = ExtDic
                        UpdateExtents(ExtPnt.Location)
                        _PntLst.Add(ExtPnt)
                    Next
                End If
                ' IsValid is set even when the required columns were not found and no point was
                ' read.
                _ValFil = True
            Case ".DAT"
                Using FilRdr As New StreamReader(FilNam, System.Text.Encoding.Default)
                    While FilRdr.Peek() >= 0
                        Dim LinStr As String = FilRdr.ReadLine.Trim
                        If GenStrings.IsValid(LinStr) Then
                            Dim ImpLst As New List(Of String)((LinStr).Split(","))
                            Dim ImpPnt As New SurveyPoint
                            With ImpPnt
                                .Point = ImpLst.Item(0).Trim
                                ' The field order differs from the other text readers: easting
                                ' comes second and northing third. The .DAT writer in Export uses
                                ' the same order, so files it writes read back with coordinates in
                                ' place.
                                .Easting = ToDouble(ImpLst.Item(1).Trim())
                                .Northing = ToDouble(ImpLst.Item(2).Trim())
                                .Elevation = ToDouble(ImpLst.Item(3).Trim())
                                .RawDescription = If(ImpLst.Count > 4, ImpLst.Item(4).Trim, "")
                            End With
                            UpdateExtents(ImpPnt.Location)
                            _PntLst.Add(ImpPnt)
                        End If
                    End While
                    FilRdr.Close()
                End Using
                _ValFil = True
            Case ".GSI"
                Dim ObsStr As String = ""
                Dim ObsLst As New List(Of String)
                Dim GsiLst As New List(Of String)(System.IO.File.ReadAllLines(FilNam))
                ' The word width comes from the first line only: 24 characters when that line
                ' starts with *, otherwise 16. The * is then stripped from every line before the
                ' lines are joined.
                Dim FilWid As Integer = IIf(GsiLst(0).StartsWith("*"), 24, 16)
                For Each DatRcd In GsiLst
                    DatRcd = DatRcd.Replace("*", "")
                    ' Lines are joined into one block per point. A line starting with 11 closes
                    ' the block built so far and starts a new one, so any lines before the first
                    ' 11 line form a block of their own.
                    If DatRcd.StartsWith("11") Then
                        If GenStrings.IsValid(ObsStr) Then
                            ObsLst.Add(ObsStr)
                        End If
                        ObsStr = ""
                    End If
                    ObsStr &= DatRcd
                Next
                ' The last block has no following 11 line to close it, so it is added here.
                If GenStrings.IsValid(ObsStr) Then ObsLst.Add(ObsStr)
                For Each DatRcd In ObsLst
                    Dim ExtPnt As New SurveyPoint
                    ' Northing and easting start as NaN so that a block lacking either coordinate
                    ' word can be recognised and dropped below; elevation has no such marker.
                    ExtPnt.Northing = Double.NaN
                    ExtPnt.Easting = Double.NaN
                    ' SplitLength cuts the joined block into words of the chosen width, and each
                    ' non-blank word is decoded on its own.
                    Dim DatLst As List(Of String) = SplitLength(DatRcd, FilWid, True)
                    For Each DatPag In DatLst
                        DatPag = DatPag.Trim
                        If GenStrings.IsValid(DatPag) Then
                            ' The first two characters are the word's index, and the value is
                            ' everything from the ninth character on, with leading zeros removed.
                            Dim RcdNum As String = DatPag.Substring(0, 2)
                            Dim RcdCrd As String = DatPag.Substring(8).TrimStart("0")
                            Select Case RcdNum
                                Case "11"
                                    ExtPnt.Point = RcdCrd
                                ' Every text word in these two index ranges is appended to the
                                ' description, with a single space between words, in the order the
                                ' words appear.
                                Case "41" To "49", "71" To "79" 'Any Text Field
                                    ExtPnt.RawDescription &= IIf(ExtPnt.RawDescription.Length > 0, " ", "")
                                    ExtPnt.RawDescription &= RcdCrd.Trim
                                Case "81", "84"
                                    ' The value is a run of digits with implied decimals: three
                                    ' for easting and northing, two for elevation. Example:
                                    ' 12345678 gives easting 12345.678, and 12345 as an elevation
                                    ' gives 123.45.
                                    Dim NstVal As String = RcdCrd.Substring(0, RcdCrd.Length - 3)
                                    Dim NstDcm As String = RcdCrd.Substring(RcdCrd.Length - 3)
                                    ExtPnt.Easting = NstVal & "." & NstDcm
                                Case "82", "85"
                                    Dim NstVal As String = RcdCrd.Substring(0, RcdCrd.Length - 3)
                                    Dim NstDcm As String = RcdCrd.Substring(RcdCrd.Length - 3)
                                    ExtPnt.Northing = NstVal & "." & NstDcm
                                Case "83", "86"
                                    Dim NstVal As String = RcdCrd.Substring(0, RcdCrd.Length - 2)
                                    Dim NstDcm As String = RcdCrd.Substring(RcdCrd.Length - 2)
                                    ExtPnt.Elevation = NstVal & "." & NstDcm
                            End Select
                        End If
                    Next
                    ' A block is kept only if it named a point and set both northing and easting.
                    ' Of all the readers, only this one also copies the trimmed text into
                    ' FullDescription.
                    If GenStrings.IsValid(ExtPnt.Point) Then
                        ExtPnt.RawDescription = ExtPnt.RawDescription.Trim
                        ExtPnt.FullDescription = ExtPnt.RawDescription
                        If Not Double.IsNaN(ExtPnt.Northing) AndAlso Not Double.IsNaN(ExtPnt.Easting) Then
                            UpdateExtents(ExtPnt.Location)
                            _PntLst.Add(ExtPnt)
                        End If
                    End If
                Next
                _ValFil = True
            Case ".JXL"
                Dim PntDoc As New XmlDocument
                ' With no XmlResolver set, Load does not fetch external resources such as a
                ' referenced DTD or entity while parsing.
                PntDoc.XmlResolver = Nothing
                PntDoc.Load(FilNam)
                If PntDoc IsNot Nothing Then
                    ' GetElementsByTagName matches PointRecord elements anywhere in the tree. Each
                    ' one becomes a point, even when it has no Name or coordinate child.
                    Dim PntLst As XmlNodeList = PntDoc.GetElementsByTagName("PointRecord")
                    For Each RecNod As XmlNode In PntLst
                        Dim JxlPnt As New SurveyPoint
                        For Each PntNod As XmlNode In RecNod
                            Select Case PntNod.LocalName
                                Case "Name"
                                    JxlPnt.Point = PntNod.InnerText
                                ' Grid and ComputedGrid both supply coordinates; if a record holds
                                ' both, the one that appears later among its children wins. Val
                                ' converts the leading numeric part of the text and gives 0 when
                                ' there is none.
                                Case "Grid", "ComputedGrid"
                                    JxlPnt.Northing = Val(PntNod.SelectSingleNode("North").InnerText)
                                    JxlPnt.Easting = Val(PntNod.SelectSingleNode("East").InnerText)
                                    JxlPnt.Elevation = Val(PntNod.SelectSingleNode("Elevation").InnerText)
                                Case "Code"
                                    JxlPnt.RawDescription = PntNod.InnerText
                            End Select
                        Next
                        UpdateExtents(JxlPnt.Location)
                        _PntLst.Add(JxlPnt)
                    Next
                End If
                _ValFil = True

            Case ".LUP"
                ' The BinaryReader decodes ReadChars with its default UTF-8 encoding, so each
                ' character count below moves the stream by that many bytes only while the text is
                ' single-byte.
                Using LupRdr As New BinaryReader(System.IO.File.Open(FilNam, FileMode.Open, FileAccess.Read))
                    Dim LupDat As String = New String(LupRdr.ReadChars(10))
                    Dim LupTyp As String = New String(LupRdr.ReadChars(6))
                    ' Only files whose six-character type field trims to 3.0 are read. Any other
                    ' type adds no points but still sets IsValid.
                    If LupTyp.Trim = "3.0" Then

                        ' After the point count and a 40-character field, 46 bytes are skipped.
                        ' Next comes a counted run of 20-byte entries and, after one more Int16, a
                        ' counted run of 18-byte entries, which leaves the stream at the first
                        ' point record.
                        Dim PntCnt As Int16 = LupRdr.ReadInt16
                        Dim LupDes As String = New String(LupRdr.ReadChars(40))
                        LupRdr.ReadBytes(46)
                        Dim PrjLst As Int16 = LupRdr.ReadInt16
                        For BytIx As Int16 = 0 To PrjLst - 1
                            LupRdr.ReadBytes(20)
                        Next
                        Dim PntDat As Int16 = LupRdr.ReadInt16
                        Dim PntPnt As Int16 = LupRdr.ReadInt16
                        For DatIx As Integer = 0 To PntPnt - 1
                            LupRdr.ReadBytes(18)
                        Next
                        ' Each point record has 85 bytes of fixed fields followed by a description
                        ' whose length is the Int16 read just before it. Records therefore vary in
                        ' length and must be read in order. A count of zero or less reads none.
                        For PntIx As Int16 = 1 To PntCnt
                            Dim PntFrm As String = New String(LupRdr.ReadChars(8))
                            Dim PntTyp As Int16 = LupRdr.ReadInt16()
                            Dim PntNam As String = New String(LupRdr.ReadChars(8))
                            Dim PntNor As Double = LupRdr.ReadDouble()
                            Dim PntEas As Double = LupRdr.ReadDouble()
                            Dim PntElv As Single = LupRdr.ReadSingle()
                            Dim PntLev As Int16 = LupRdr.ReadInt16()
                            Dim PntCls As Int16 = LupRdr.ReadInt16()
                            Dim PntFlg As Int16 = LupRdr.ReadInt16()
                            Dim PntAux As Int16 = LupRdr.ReadInt16()
                            Dim PntMrk As Int16 = LupRdr.ReadInt16()
                            Dim PntDte As String = New String(LupRdr.ReadChars(8))
                            Dim PntTim As String = New String(LupRdr.ReadChars(1))
                            Dim PntHgt As String = New String(LupRdr.ReadChars(7))
                            Dim PntVec As String = New String(LupRdr.ReadChars(7))
                            Dim PntChi As Single = LupRdr.ReadSingle()
                            Dim PntAzm As Single = LupRdr.ReadSingle()
                            Dim PntPit As Single = LupRdr.ReadSingle()
                            Dim DesLen As Int16 = LupRdr.ReadInt16()
                            Dim PntDes As String = New String(LupRdr.ReadChars(DesLen))
                            Dim LupPnt As New SurveyPoint
                            With LupPnt
                                ' Only the name, coordinates and description are kept. The name
                                ' keeps its 8-character padding, while the description is trimmed.
                                .Point = PntNam
                                .Northing = PntNor
                                .Easting = PntEas
                                .Elevation = PntElv
                                .RawDescription = PntDes.Trim
                            End With
                            UpdateExtents(LupPnt.Location)
                            _PntLst.Add(LupPnt)
                        Next
                    End If
                    LupRdr.Close()
                End Using
                _ValFil = True
            Case ".MDB"
                'Point Editor will import from Microsoft Access
                Dim TmpNam As String = Path.GetTempPath & "tempfile.mdb"
                File.Copy(FilNam, TmpNam, True)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading Point Table ...", False)
                ' The POINTS table supplies the PNO, NTH, EST, ELV and DSC columns, assigned
                ' through implicit conversion.
                Dim PntTbl As DataTable = AppSupport.DbGetDataTable(TmpNam, "POINTS")
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading Point Table ... Done.", True)
                If PntTbl.Rows.Count > 0 Then
                    For Ix As Integer = 0 To PntTbl.Rows.Count - 1
                        Dim ConPnt As New SurveyPoint
                        Dim PntDsc As String
                        With ConPnt
                            .Point = PntTbl.Rows(Ix).Item("PNO")
                            .Northing = PntTbl.Rows(Ix).Item("NTH")
                            .Easting = PntTbl.Rows(Ix).Item("EST")
                            .Elevation = PntTbl.Rows(Ix).Item("ELV")
                            ' DSC is the only column checked for DBNull; a row with a null DSC
                            ' keeps the description that a new SurveyPoint starts with.
                            If Not IsDBNull(PntTbl.Rows(Ix).Item("DSC")) Then
                                PntDsc = PntTbl.Rows(Ix).Item("DSC")
                                .RawDescription = PntDsc
                            End If
                        End With
                        UpdateExtents(ConPnt.Location)
                        _PntLst.Add(ConPnt)
                    Next
                End If
                File.Delete(TmpNam)
                _ValFil = True
            Case ".PRO"
                Using FilRdr As New StreamReader(FilNam, System.Text.Encoding.Default)
                    Dim LinStr As String
                    Dim ImpLst As List(Of String)
                    Dim ImpPnt As SurveyPoint
                    While FilRdr.Peek() >= 0
                        LinStr = FilRdr.ReadLine.Trim
                        ' Only lines starting with STORE are points. The name is what follows
                        ' those five letters in the first field, trimmed, and the last field holds
                        ' "elevation *description".
                        If LinStr.ToUpper.StartsWith("STORE") Then
                            ImpLst = New List(Of String)((LinStr).Split(","))
                            ImpPnt = New SurveyPoint
                            With ImpPnt
                                ' After trimming, the first five characters of the first field are
                                ' STORE in some letter case, so STORE   101 gives the name 101.
                                .Point = ImpLst.Item(0).Trim.Substring(5).Trim
                                .Northing = CDbl(ImpLst.Item(1).Trim())
                                .Easting = CDbl(ImpLst.Item(2).Trim())
                                .Elevation = CDbl(SplitFirst(ImpLst.Item(3).Trim(), "*"))
                                .RawDescription = SplitLast(ImpLst.Item(3).Trim(), "*")
                            End With
                            UpdateExtents(ImpPnt.Location)
                            _PntLst.Add(ImpPnt)
                        End If
                    End While
                    FilRdr.Close()
                End Using
                _ValFil = True
            Case ".TDS"

                Dim TDSNum As Integer = FreeFile()
                FileOpen(TDSNum, FilNam, Microsoft.VisualBasic.OpenMode.Binary)
                ' The first 25 characters must match this signature; otherwise no points are read,
                ' though IsValid is still set.
                Dim SigStr As String = InputString(TDSNum, 25)
                If SigStr = "TDS Construction Job File" Then
                    ' Records are taken to start at byte 3300 and to be 152 bytes long: 35 and 50
                    ' characters, three 8-byte Doubles and 43 characters. Example: a 4820-byte
                    ' file gives (4820 - 3300) \ 152 + 1 = 11 records.
                    Dim PntLst As Integer = (LOF(TDSNum) - 3300) \ 152 + 1
                    If PntLst > 0 Then
                        Dim PntNam As String
                        Dim PntNor As Double, PntEas As Double, PntElv As Double
                        Dim StdStr As String, FulStr As String
                        Seek(TDSNum, 3300)
                        For ObsCnt As Integer = 0 To PntLst - 1
                            StdStr = InputString(TDSNum, 35)
                            FulStr = InputString(TDSNum, 50)
                            FileGet(TDSNum, PntNor)
                            FileGet(TDSNum, PntEas)
                            FileGet(TDSNum, PntElv)
                            Dim PntCod As String = InputString(TDSNum, 43)
                            ' Null characters are removed from the name and from the second text
                            ' field, which becomes the description, before both are trimmed.
                            ' PntCod is read only to reach the next record.
                            PntNam = StdStr.Replace(vbNullChar, "")
                            FulStr = FulStr.Replace(vbNullChar, "")
                            Dim ExtPnt As New SurveyPoint
                            With ExtPnt
                                .Point = PntNam.Trim
                                .Northing = PntNor
                                .Easting = PntEas
                                .Elevation = PntElv
                                .RawDescription = FulStr.Trim
                                UpdateExtents(.Location)
                                _PntLst.Add(ExtPnt)
                            End With
                        Next
                    End If
                End If
                FileClose(TDSNum)
                _ValFil = True
            Case ".XLSX"

                Dim TblSet As New DataSet
                ' Only the first table of the loaded set is searched for point columns.
                LoadXLSx(TblSet, FilNam)
                If TblSet.Tables.Count > 0 Then
                    Dim PntFld As String = ""
                    Dim NorFld As String = ""
                    Dim EasFld As String = ""
                    Dim EleFld As String = ""
                    Dim PntTbl As DataTable = TblSet.Tables(0)
                    ' Columns are matched by the start of their upper-cased names, and each test
                    ' runs on every column, so when several columns match, the last one in column
                    ' order wins. Any name starting with P counts as the point column, and a
                    ' column named exactly ELV counts as elevation as well as names starting with
                    ' ELE.
                    For Each TblCol As DataColumn In PntTbl.Columns
                        If TblCol.ColumnName.ToUpper.StartsWith("P") Then
                            PntFld = TblCol.ColumnName
                        End If
                        If TblCol.ColumnName.ToUpper.StartsWith("NOR") Then
                            NorFld = TblCol.ColumnName
                        End If
                        If TblCol.ColumnName.ToUpper.StartsWith("EAS") Then
                            EasFld = TblCol.ColumnName
                        End If
                        If TblCol.ColumnName.ToUpper.StartsWith("ELE") Then
                            EleFld = TblCol.ColumnName
                        End If
                        If TblCol.ColumnName.ToUpper.Equals("ELV") Then
                            EleFld = TblCol.ColumnName
                        End If
                    Next
                    'IF NORTHING AND EASTING FIELDS EXISTS IMPORT
                    If NorFld.Length > 0 AndAlso EasFld.Length > 0 Then
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading Point Table ...", False)
                        'PURGE EMPTY ROWS
                        PurgeEmptyRows(PntTbl)
                        ' Rows with no point value are numbered from 1 in the order they are met,
                        ' counting only such rows: if the first and third rows lack names, they
                        ' become 1 and 2.
                        Dim AutoNum As UInteger = 1
                        If PntTbl.Rows.Count > 0 Then
                            Dim PntLin As String
                            Dim NewPnt As SurveyPoint
                            For PntIdx As Integer = 0 To PntTbl.Rows.Count - 1
                                PntLin = ""
                                NewPnt = New SurveyPoint
                                'LOOP THROUGH COLUMNS
                                For ColIdx As Integer = 0 To PntTbl.Columns.Count - 1
                                    'IF THERE IS DATA
                                    Dim DatVal As String = ""
                                    If Not IsDBNull(PntTbl.Rows(PntIdx).Item(ColIdx)) Then
                                        DatVal = PntTbl.Rows(PntIdx).Item(ColIdx)
                                    End If
                                    ' The cases are tested in order, so a column chosen for two
                                    ' roles takes the first one listed. Every column not chosen
                                    ' for a role is appended to the description in column order,
                                    ' separated by single spaces.
                                    Select Case PntTbl.Columns(ColIdx).ColumnName
                                        Case PntFld
                                            NewPnt.Point = DatVal
                                        Case NorFld
                                            ' A non-numeric or empty cell in a coordinate column
                                            ' is ignored and the point keeps its default for that
                                            ' value, yet the point is still added.
                                            If IsNumeric(DatVal) Then NewPnt.Northing = DatVal
                                        Case EasFld
                                            If IsNumeric(DatVal) Then NewPnt.Easting = DatVal
                                        Case EleFld
                                            If IsNumeric(DatVal) Then NewPnt.Elevation = DatVal
                                        Case Else
                                            'Treat as dummy field
                                            PntLin &= IIf(PntLin.Length > 0, " ", "")
                                            PntLin &= PntTbl.Rows(PntIdx).Item(ColIdx)
                                    End Select
                                Next
                                'Make Automatic Number If None Specified
                                If NewPnt.Point = "" Then
                                    NewPnt.Point = AutoNum.ToString
                                    AutoNum += 1
                                End If
                                NewPnt.RawDescription = PntLin
                                UpdateExtents(NewPnt.Location)
                                _PntLst.Add(NewPnt)
                            Next
                            _ValFil = True
                        End If
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading Point Table ... Done.", True)
                    Else
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Cannot Find North/East Columns !!!", True)
                    End If
                End If
                ' Clear empties the tables of the loaded set once the points have been copied out.
                TblSet.Clear()
            Case ".ZAK"
                'Point Editor will import from Microsoft Access
                Dim TmpNam As String = Path.GetTempPath & "tempfile.mdb"
                File.Copy(FilNam, TmpNam, True)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading Point Table ...", False)
                ' The Coordinates table supplies P, N, E, Z and D. As with .CGX, no column is
                ' checked for DBNull.
                Dim PntTbl As DataTable = AppSupport.DbGetDataTable(TmpNam, "Coordinates")
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading Point Table ... Done.", True)
                If PntTbl.Rows.Count > 0 Then
                    For Ix As Integer = 0 To PntTbl.Rows.Count - 1
                        Dim ConPnt As New SurveyPoint
                        Dim PntDsc As String
                        With ConPnt
                            .Point = PntTbl.Rows(Ix).Item("P")
                            .Northing = PntTbl.Rows(Ix).Item("N")
                            .Easting = PntTbl.Rows(Ix).Item("E")
                            .Elevation = PntTbl.Rows(Ix).Item("Z")
                            PntDsc = PntTbl.Rows(Ix).Item("D")
                            .RawDescription = PntDsc
                        End With
                        UpdateExtents(ConPnt.Location)
                        _PntLst.Add(ConPnt)
                    Next
                End If
                File.Delete(TmpNam)
                _ValFil = True
        End Select
    End Sub

    ''' <summary>
    ''' This exports the survey points in the collection to the file named
    ''' in the argument.
    ''' </summary>
    ''' <param name="FilNam">Name of file to receive point list</param>
    ''' <returns>Boolean</returns>
    Public Function Export(FilNam As String) As Boolean
        ' Starts False, and each listed extension sets it True after writing, so False means the
        ' extension was not recognised. Errors while writing surface as exceptions rather than as
        ' a False result.
        Export = False
        ' One file number is reserved up front and used by the .CR5, .CRD and .PRO writers, which
        ' use the VB file functions.
        Dim FilNum As Integer = FreeFile()
        Select Case Path.GetExtension(FilNam).ToUpper
            Case ".AUF"
                Using ExpWrt As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
                    For Each PntEnt As SurveyPoint In _PntLst
                        Dim ExpNam As List(Of String) = CharList(PntEnt.Point, True)
                        Dim ExpDes As List(Of String) = CharList(PntEnt.RawDescription, True)
                        ' Commas are stripped from the description so each line keeps exactly five
                        ' fields; the point name is written unchanged.
                        ExpWrt.WriteLine(String.Format("{0},{1},{2},{3},{4}", PntEnt.Point, PntEnt.Northing, PntEnt.Easting, PntEnt.Elevation, PntEnt.RawDescription.Replace(",", "")))
                    Next
                End Using
                Export = True
            Case ".CAL"
                Using ExpWrt As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
                    'Put Stream Header
                    ExpWrt.WriteLine("AC:PD")
                    For Each PntEnt As SurveyPoint In _PntLst
                        ExpWrt.WriteLine("PN:" & PntEnt.Point)
                        ExpWrt.WriteLine("XX:" & PntEnt.Easting)
                        ExpWrt.WriteLine("YY:" & PntEnt.Northing)
                        ExpWrt.WriteLine("ZZ:" & PntEnt.Elevation)
                        ExpWrt.WriteLine("PD:" & PntEnt.RawDescription)
                    Next
                    ExpWrt.Close()
                    Export = True
                End Using
            Case ".CR5"
                ' TdsLst and TdsEnd start at opposite extremes so the first numeric name sets
                ' both, and non-numeric names do not affect the range. Example: names 3, A, 7 give
                ' 3 and 7.
                Dim TdsLst As Integer = Integer.MaxValue, TdsEnd As Integer = Integer.MinValue, TdsNum As Integer
                For Each ExtPnt As SurveyPoint In _PntLst
                    If IsNumeric(ExtPnt.Point) Then
                        TdsNum = ExtPnt.Point
                        TdsLst = Math.Min(TdsLst, TdsNum)
                        TdsEnd = Math.Max(TdsEnd, TdsNum)
                    End If
                Next
                ' IsSequential checks the names in list order; when they do not climb by one from
                ' the first, the header's first-point field gets -1 instead of the minimum.
                If Not IsSequential(_PntLst) Then TdsLst = -1
                Dim TDSHed As New TripodDataHeader
                With TDSHed
                    .Fil = Path.GetFileNameWithoutExtension(FilNam)
                    .Fut = "Created by AlreMex Civil/Survey"
                    .Fst = TdsLst
                    .Lst = TdsEnd
                End With
                ' Binary mode opens an existing file without truncating it, so the old file is
                ' deleted first to keep stale bytes of a longer file from trailing the new
                ' records.
                If File.Exists(FilNam) Then File.Delete(FilNam)
                FileOpen(FilNum, FilNam, Microsoft.VisualBasic.OpenMode.Binary)
                FilePut(FilNum, TDSHed)
                Dim TDSPnt As New TripodDataRecord
                For Each ExtPnt As SurveyPoint In _PntLst
                    With TDSPnt
                        .Pnt = ExtPnt.Point & StrDup(10, vbNullChar)
                        .Nor = ExtPnt.Northing
                        .Eas = ExtPnt.Easting
                        .Elv = ExtPnt.Elevation
                        ' The description is padded with null characters before the structure is
                        ' written. FilePut writes the fixed 17 bytes declared for Des, so the
                        ' padding fills short text.
                        .Des = (ExtPnt.RawDescription & StrDup(32, vbNullChar))
                    End With
                    FilePut(FilNum, TDSPnt)
                Next
                FileClose(FilNum)
                Export = True
            Case ".CRD"
                Dim HedCrd As New SurvCADDAlphaHeader
                Dim HedAph As New SurvCADDAlphaRecord
                With HedCrd
                    .DatTim = Format(DateAndTime.Now, "MM/dd/yyyy") & StrDup(32, vbNullChar)
                    .FilDes = "Created by AlreMex Civil/Survey" & StrDup(32, vbNullChar)
                    .FilFmt = "New CRD Format" & StrDup(32, vbNullChar)
                    .Id = 0.0#
                End With
                If File.Exists(FilNam) Then File.Delete(FilNam)
                FileOpen(FilNum, FilNam, Microsoft.VisualBasic.OpenMode.Binary)
                FilePut(FilNum, HedCrd)
                For Each ExtPnt As SurveyPoint In _PntLst
                    With HedAph
                        ' Together with the New CRD Format header and the 66-byte records, this
                        ' matches the alpha layout the .CRD reader checks for, so a written file
                        ' reads back through that branch.
                        .Id = ExtPnt.Point & StrDup(10, vbNullChar)
                        .Nor = ExtPnt.Northing
                        .Eas = ExtPnt.Easting
                        .Elv = ExtPnt.Elevation
                        .Des = (ExtPnt.RawDescription & StrDup(32, vbNullChar))
                    End With
                    FilePut(FilNum, HedAph)
                Next
                FileClose(FilNum)
                Export = True

            Case ".CRDB"
                Dim NewSet As New DataSet
                NewSet.DataSetName = Path.GetFileNameWithoutExtension(FilNam)
                NewSet.EnforceConstraints = False
                ' The table name Coordinates and the columns P, N, E, Z and D match what the .CRDB
                ' reader looks for, so an exported file can be imported again. LockStatus is
                ' written as 0 on every row.
                Dim CrdTbl As DataTable = NewSet.Tables.Add()
                CrdTbl.TableName = "Coordinates"
                Dim DefCol As DataColumn = CrdTbl.Columns.Add("P", Type.GetType("System.String"))
                DefCol.DefaultValue = StrDup(32, " ")
                DefCol = CrdTbl.Columns.Add("N", Type.GetType("System.Double"))
                DefCol.DefaultValue = 0.0
                DefCol = CrdTbl.Columns.Add("E", Type.GetType("System.Double"))
                DefCol.DefaultValue = 0.0
                DefCol = CrdTbl.Columns.Add("Z", Type.GetType("System.Double"))
                DefCol.DefaultValue = 0.0
                DefCol = CrdTbl.Columns.Add("D", Type.GetType("System.String"))
                DefCol.DefaultValue = StrDup(64, " ")
                DefCol = CrdTbl.Columns.Add("LockStatus", Type.GetType("System.Int32"))
                DefCol.DefaultValue = 0
                For Each ExtPnt As SurveyPoint In _PntLst
                    Dim NewRow As DataRow = CrdTbl.Rows.Add
                    NewRow.Item("P") = ExtPnt.Point
                    NewRow.Item("N") = ExtPnt.Northing
                    NewRow.Item("E") = ExtPnt.Easting
                    NewRow.Item("Z") = ExtPnt.Elevation
                    NewRow.Item("D") = ExtPnt.RawDescription
                    NewRow.Item("LockStatus") = 0
                Next
                ComSqlLite.PutSqlDataSet(FilNam, NewSet)
                Export = True
            Case ".CSV", ".TXT"
                Using ExpWrt As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
                    ' Without extended fields no header row is written, so the first line holds
                    ' data rather than column names; on import CsvHeader then normally returns
                    ' False and the format-driven text reader takes the file.
                    If Not PointList.HasExtended(_PntLst) Then
                        For Each PntEnt As SurveyPoint In _PntLst
                            ExpWrt.WriteLine(String.Format("{0},{1},{2},{3},{4}", PntEnt.Point, PntEnt.Northing, PntEnt.Easting, PntEnt.Elevation, PntEnt.RawDescription.Replace(",", "")))
                        Next
                    Else
                        ' When any point has extended fields, a header row of field names is
                        ' written, the five fixed fields then the extended ones, and each extended
                        ' value follows in that header's order. Commas are stripped from values so
                        ' the columns stay aligned.
                        Dim FldLst As List(Of String) = PointList.FieldList(_PntLst, True)
                        ' The header begins with Point, Northing and Easting, which satisfies
                        ' CsvHeader, so Import sends the file to the header-aware .CSV reader.
                        ExpWrt.WriteLine("Point,Northing,Easting,Elevation,Description," & Joined(FldLst, ","))
                        For Each ExtPnt In _PntLst
                            Dim ExtStr As String = ""
                            ExtStr &= ExtPnt.Point & ","
                            ExtStr &= ExtPnt.Northing.ToString & ","
                            ExtStr &= ExtPnt.Easting.ToString & ","
                            ExtStr &= ExtPnt.Elevation.ToString & ","
                            ExtStr &= ExtPnt.RawDescription.Replace(",", "")
                            ' A point with no extended fields gets only the five fixed fields, so
                            ' its line has fewer fields than the header. A point with some
                            ' extended fields gets an empty field for each name it lacks.
                            If ExtPnt.Extended IsNot Nothing AndAlso ExtPnt.Extended.Count > 0 Then
                                Dim ExtDic As Dictionary(Of String, String) = ExtPnt.Extended
                                For Each FldNam In FldLst
                                    ExtStr &= ","
                                    If ExtDic.ContainsKey(FldNam) Then
                                        ExtStr &= ExtDic(FldNam).Replace(",", "")
                                    End If
                                Next
                            End If
                            ExpWrt.WriteLine(ExtStr)
                        Next
                    End If
                    Export = True
                End Using
                Export = True
            Case ".DBF"
                Dim ExpTbl As New DataTable
                ' The column names and order match those of the .XLSX export.
                ExpTbl.Columns.Add("PNT", Type.GetType("System.String"))
                ExpTbl.Columns.Add("NOR", Type.GetType("System.Double"))
                ExpTbl.Columns.Add("EAS", Type.GetType("System.Double"))
                ExpTbl.Columns.Add("ELV", Type.GetType("System.Double"))
                ExpTbl.Columns.Add("DES", Type.GetType("System.String"))
                For Each ExtPnt As SurveyPoint In _PntLst
                    Dim NewRow As DataRow = ExpTbl.Rows.Add
                    NewRow.Item(0) = ExtPnt.Point
                    NewRow.Item(1) = ExtPnt.Northing
                    NewRow.Item(2) = ExtPnt.Easting
                    NewRow.Item(3) = ExtPnt.Elevation
                    NewRow.Item(4) = ExtPnt.RawDescription
                Next
                SaveDBF(ExpTbl, FilNam)
                ExpTbl.Clear()
                Export = True

            Case ".DXF"
                Using DxfWrt As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
                    ' The DXF is written by hand as alternating group-code and value lines. The
                    ' header section sets $PDMODE to 32 and $PDSIZE to 2.0, and every entity goes
                    ' on layer 0.
                    DxfWrt.WriteLine("  0")
                    DxfWrt.WriteLine("SECTION")
                    DxfWrt.WriteLine("  2")
                    DxfWrt.WriteLine("HEADER")
                    DxfWrt.WriteLine("  9")
                    DxfWrt.WriteLine("$PDMODE")
                    DxfWrt.WriteLine(" 70")
                    DxfWrt.WriteLine("32")
                    DxfWrt.WriteLine("  9")
                    DxfWrt.WriteLine("$PDSIZE")
                    DxfWrt.WriteLine(" 40")
                    DxfWrt.WriteLine("2.0")
                    DxfWrt.WriteLine("  0")
                    DxfWrt.WriteLine("ENDSEC")
                    DxfWrt.WriteLine("  0")
                    DxfWrt.WriteLine("SECTION")
                    DxfWrt.WriteLine("  2")
                    DxfWrt.WriteLine("ENTITIES")
                    For Each PntEnt As SurveyPoint In _PntLst
                        DxfWrt.WriteLine("  0")
                        DxfWrt.WriteLine("POINT")
                        DxfWrt.WriteLine("  8")
                        DxfWrt.WriteLine("0")
                        DxfWrt.WriteLine(" 10")
                        ' The point's easting goes under group 10, its northing under group 20 and
                        ' its elevation under group 38.
                        DxfWrt.WriteLine(PntEnt.Easting)
                        DxfWrt.WriteLine(" 20")
                        DxfWrt.WriteLine(PntEnt.Northing)
                        DxfWrt.WriteLine(" 38")
                        DxfWrt.WriteLine(PntEnt.Elevation)
                        If PntEnt.Point.Trim.Length > 0 Then
                            DxfWrt.WriteLine("  0")
                            DxfWrt.WriteLine("TEXT")
                            DxfWrt.WriteLine("  8")
                            DxfWrt.WriteLine("0")
                            DxfWrt.WriteLine(" 10")
                            ' The name text is placed 3 units east of the point, and the
                            ' description text 3 units east and 5 units south, both 4.0 high. For
                            ' a point at easting 1000, northing 2000, the name sits at 1003,2000
                            ' and the description at 1003,1995. Each text is written only when its
                            ' string is not blank.
                            DxfWrt.WriteLine(PntEnt.Easting + 3)
                            DxfWrt.WriteLine(" 20")
                            DxfWrt.WriteLine(PntEnt.Northing + 0)
                            DxfWrt.WriteLine(" 30")
                            DxfWrt.WriteLine(PntEnt.Elevation)
                            DxfWrt.WriteLine(" 40")
                            DxfWrt.WriteLine("4.0")
                            DxfWrt.WriteLine("  1")
                            DxfWrt.WriteLine(PntEnt.Point)
                        End If
                        If PntEnt.RawDescription.Trim.Length > 0 Then
                            DxfWrt.WriteLine("  0")
                            DxfWrt.WriteLine("TEXT")
                            DxfWrt.WriteLine("  8")
                            DxfWrt.WriteLine("0")
                            DxfWrt.WriteLine(" 10")
                            DxfWrt.WriteLine(PntEnt.Easting + 3)
                            DxfWrt.WriteLine(" 20")
                            DxfWrt.WriteLine(PntEnt.Northing - 5)
                            DxfWrt.WriteLine(" 30")
                            DxfWrt.WriteLine(PntEnt.Elevation)
                            DxfWrt.WriteLine(" 40")
                            DxfWrt.WriteLine("4.0")
                            DxfWrt.WriteLine("  1")
                            DxfWrt.WriteLine(PntEnt.RawDescription)
                        End If
                    Next
                    DxfWrt.WriteLine("  0")
                    DxfWrt.WriteLine("ENDSEC")
                    DxfWrt.WriteLine("  0")
                    DxfWrt.WriteLine("EOF")
                    DxfWrt.Close()
                End Using
                Export = True
            Case ".DAT"
                Using ExpWrt As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
                    For Each PntEnt As SurveyPoint In _PntLst
                        ' Easting is written before northing, the same order the .DAT reader
                        ' expects.
                        ExpWrt.WriteLine(String.Format("{0},{1},{2},{3},{4}", PntEnt.Point, PntEnt.Easting, PntEnt.Northing, PntEnt.Elevation, PntEnt.RawDescription.Replace(",", "")))
                    Next
                End Using
                Export = True
            Case ".KML"
                ' The whole KML document is built in memory and written in one call at the end.
                Dim KmlStr As New Text.StringBuilder(100000)
                KmlStr.AppendLine("<?xml version='1.0' encoding='UTF-8'?>")
                KmlStr.AppendLine("<kml xmlns='http://earth.google.com/kml/2.2'>")
                KmlStr.AppendLine(StrDup(1, vbTab) & "<Document>")
                KmlStr.AppendLine(StrDup(2, vbTab) & "<name>" & Path.GetFileNameWithoutExtension(FilNam).Replace("&", "-") & "</name>")
                KmlStr.AppendLine(StrDup(2, vbTab) & "<Style id='s_ylw-pushpin'>")
                KmlStr.AppendLine(StrDup(3, vbTab) & "<IconStyle>")
                KmlStr.AppendLine(StrDup(4, vbTab) & "<scale>1.2</scale>")
                KmlStr.AppendLine(StrDup(4, vbTab) & "<Icon>")
                KmlStr.AppendLine(StrDup(5, vbTab) & "<href>http://maps.google.com/mapfiles/kml/shapes/placemark_circle.png</href>")
                KmlStr.AppendLine(StrDup(4, vbTab) & "</Icon>")
                KmlStr.AppendLine(StrDup(3, vbTab) & "</IconStyle>")
                KmlStr.AppendLine(StrDup(2, vbTab) & "</Style>")
                KmlStr.AppendLine(StrDup(2, vbTab) & "<StyleMap id='m_ylw-pushpin'>")
                KmlStr.AppendLine(StrDup(3, vbTab) & "<Pair>")
                KmlStr.AppendLine(StrDup(4, vbTab) & "<key>normal</key>")
                KmlStr.AppendLine(StrDup(4, vbTab) & "<styleUrl>#s_ylw-pushpin</styleUrl>")
                KmlStr.AppendLine(StrDup(3, vbTab) & "</Pair>")
                KmlStr.AppendLine(StrDup(3, vbTab) & "<Pair>")
                KmlStr.AppendLine(StrDup(4, vbTab) & "<key>highlight</key>")
                KmlStr.AppendLine(StrDup(4, vbTab) & "<styleUrl>#s_ylw-pushpin_hl</styleUrl>")
                KmlStr.AppendLine(StrDup(3, vbTab) & "</Pair>")
                KmlStr.AppendLine(StrDup(2, vbTab) & "</StyleMap>")
                KmlStr.AppendLine(StrDup(2, vbTab) & "<Style id='s_ylw-pushpin_hl'>")
                KmlStr.AppendLine(StrDup(3, vbTab) & "<IconStyle>")
                KmlStr.AppendLine(StrDup(4, vbTab) & "<scale>1.2</scale>")
                KmlStr.AppendLine(StrDup(4, vbTab) & "<Icon>")
                KmlStr.AppendLine(StrDup(5, vbTab) & "<href>http://maps.google.com/mapfiles/kml/shapes/placemark_circle_highlight.png</href>")
                KmlStr.AppendLine(StrDup(4, vbTab) & "</Icon>")
                KmlStr.AppendLine(StrDup(3, vbTab) & "</IconStyle>")
                KmlStr.AppendLine(StrDup(2, vbTab) & "</Style>")
                For Each KmlPnt As SurveyPoint In _PntLst
                    KmlStr.AppendLine(StrDup(3, vbTab) & "<Placemark>")
                    ' The placemark name is XML-escaped, while the description table sits inside
                    ' CDATA, where only ampersands are replaced with plus signs.
                    KmlStr.AppendLine(StrDup(4, vbTab) & "<name>" & System.Security.SecurityElement.Escape(KmlPnt.Point) & "</name>")
                    KmlStr.Append(StrDup(4, vbTab) & "<description><![CDATA[<table>")
                    KmlStr.Append("<tr><td align='right'>Point:</td><td><b>" & KmlPnt.Point.Replace("&", "+") & "</b></td></tr>")
                    KmlStr.Append("<tr><td align='right'>Description:</td><td><b>" & KmlPnt.RawDescription.Replace("&", "+") & "</b></td></tr>")
                    ' Location.Y is labelled latitude and Location.X longitude. The hemisphere
                    ' letter is N or E only for values above zero, so zero and negative values get
                    ' S or W.
                    KmlStr.Append("<tr><td align='right'>Latitude:</td><td><b>" & GenFormat.FmtDmsAng(KmlPnt.Location.Y, 2) & IIf(KmlPnt.Location.Y > 0, " N", " S") & "</b></td></tr>")
                    KmlStr.Append("<tr><td align='right'>Longitude:</td><td><b>" & GenFormat.FmtDmsAng(KmlPnt.Location.X, 2) & IIf(KmlPnt.Location.X > 0, " E", " W") & "</b></td></tr>")
                    KmlStr.Append("</table>]]></description>" & vbCrLf)
                    KmlStr.AppendLine(StrDup(4, vbTab) & "<styleUrl>")
                    KmlStr.AppendLine(StrDup(5, vbTab) & "#m_ylw-pushpin")
                    KmlStr.AppendLine(StrDup(4, vbTab) & "</styleUrl>")
                    KmlStr.AppendLine(StrDup(4, vbTab) & "<Point>")
                    KmlStr.AppendLine(StrDup(5, vbTab) & "<coordinates>")
                    KmlStr.AppendLine(StrDup(6, vbTab) & SupExtPoint3d.ToStringXY(KmlPnt.Location, ""))
                    KmlStr.AppendLine(StrDup(5, vbTab) & "</coordinates>")
                    KmlStr.AppendLine(StrDup(4, vbTab) & "</Point>")
                    KmlStr.AppendLine(StrDup(3, vbTab) & "</Placemark>")
                Next
                KmlStr.AppendLine(StrDup(1, vbTab) & "</Document>")
                KmlStr.AppendLine("</kml>")
                Using ExpWrt As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
                    ExpWrt.Write(KmlStr.ToString)
                    ExpWrt.Close()
                End Using
                Export = True
            Case ".PRO"
                Dim NorFmt As String = "0.00000000"
                ' Output mode creates or overwrites the file, and Print adds no line end of its
                ' own, so each point's line is built piece by piece and closed with CrLf. Each
                ' line starts with STORE after trimming, which is what the .PRO reader looks for.
                FileOpen(FilNum, FilNam, Microsoft.VisualBasic.OpenMode.Output)
                For Each PntEnt As SurveyPoint In _PntLst
                    Print(FilNum, " STORE ")
                    ' Right keeps the last characters of the space-padded text, so values are
                    ' right-aligned and anything longer is cut from the left. For example, the
                    ' name ABCDEFG becomes BCDEFG, and northing 5000 is written as 5000.00000000
                    ' in a 24-character field.
                    Print(FilNum, Right(Space(6) & PntEnt.Point.Trim, 6))
                    Print(FilNum, ",")
                    Print(FilNum, Right(Space(24) & Format(PntEnt.Northing, NorFmt), 24))
                    Print(FilNum, ",")
                    Print(FilNum, Right(Space(24) & Format(PntEnt.Easting, NorFmt), 24))
                    Print(FilNum, ",")
                    Print(FilNum, Right(Space(15) & Format(PntEnt.Elevation, NorFmt), 15))
                    Print(FilNum, " *")
                    Print(FilNum, PntEnt.RawDescription.Trim)
                    Print(FilNum, ControlChars.CrLf)
                Next
                FileClose(FilNum)
                Export = True
            Case ".SCR"
                Using ScrStr As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
                    ' The script first draws a point and a circle at the origin and defines three
                    ' attributes, then makes them into the block SVYPNT so that each survey point
                    ' can be inserted as one block.
                    ScrStr.WriteLine("_POINT 0,0,0")
                    ScrStr.WriteLine("_CIRCLE 0,0,0 0.5")
                    ScrStr.WriteLine("-ATTDEF" & ControlChars.CrLf & ControlChars.CrLf &
                                        "DESC" & ControlChars.CrLf &
                                        "DESC" & ControlChars.CrLf & ControlChars.CrLf &
                                        "_J _C 0,-2 1 0")
                    ScrStr.WriteLine("-ATTDEF" & ControlChars.CrLf & ControlChars.CrLf &
                                        "ELEV" & ControlChars.CrLf &
                                        "ELEV" & ControlChars.CrLf & ControlChars.CrLf &
                                        "1,-0.5 1 0")
                    ScrStr.WriteLine("-ATTDEF" & ControlChars.CrLf & ControlChars.CrLf &
                                        "POINT" & ControlChars.CrLf &
                                        "POINT" & ControlChars.CrLf & ControlChars.CrLf &
                                        "_J _C 0,1 1 0")
                    ScrStr.WriteLine("_ZOOM _EXTENTS")
                    ScrStr.WriteLine("-BLOCK" & ControlChars.CrLf &
                                        "SVYPNT" & ControlChars.CrLf &
                                        "0,0 _C 2,-2 -2,2 ")
                    ' ATTREQ 1 with ATTDIA 0 makes INSERT ask for attribute values on the command
                    ' line, and the three lines after each insert supply the point name, the
                    ' elevation and the description.
                    ScrStr.WriteLine("_ATTREQ 1")
                    ScrStr.WriteLine("_ATTDIA 0")
                    For Each ExtPnt As SurveyPoint In _PntLst
                        ScrStr.WriteLine("-INSERT" & ControlChars.CrLf &
                                         "SVYPNT" & ControlChars.CrLf &
                                            SupExtPoint3d.ToStringXYZ(ExtPnt.Location, "") & ControlChars.CrLf &
                                            "1 1 0")
                        ' This writer uses FullDescription where the other writers use
                        ' RawDescription.
                        ScrStr.WriteLine(ExtPnt.Point)
                        ScrStr.WriteLine(ExtPnt.Elevation.ToString)
                        ScrStr.WriteLine(ExtPnt.FullDescription)
                    Next
                    ScrStr.WriteLine("_ZOOM _EXTENTS _ZOOM 0.95x")
                    ScrStr.Close()
                End Using
                Export = True
            Case ".XML"
                Using XmlWrt As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
                    XmlWrt.WriteLine("<?xml version='1.0'?>")
                    XmlWrt.WriteLine("<TableData>")
                    For Each PntDat As SurveyPoint In _PntLst
                        XmlWrt.WriteLine(StrDup(1, vbTab) & "<PointData>")
                        ' The name and description are escaped with SecurityElement.Escape, and
                        ' the numbers are written with default conversion.
                        XmlWrt.WriteLine(StrDup(2, vbTab) & "<Name>" & System.Security.SecurityElement.Escape(PntDat.Point) & "</Name>")
                        XmlWrt.WriteLine(StrDup(2, vbTab) & "<Northing>" & PntDat.Northing & "</Northing>")
                        XmlWrt.WriteLine(StrDup(2, vbTab) & "<Easting>" & PntDat.Easting & "</Easting>")
                        XmlWrt.WriteLine(StrDup(2, vbTab) & "<Elevation>" & PntDat.Elevation & "</Elevation>")
                        XmlWrt.WriteLine(StrDup(2, vbTab) & "<Description>" & System.Security.SecurityElement.Escape(PntDat.RawDescription) & "</Description>")
                        XmlWrt.WriteLine(StrDup(1, vbTab) & "</PointData>")
                    Next
                    XmlWrt.WriteLine("</TableData>")
                    XmlWrt.Close()
                    Export = True
                End Using
                Export = True

            Case ".XLSX"

                'Export an EXCEL XLSX File
                Dim NewSet As New DataSet
                NewSet.DataSetName = Path.GetFileNameWithoutExtension(FilNam)
                ' The column names match what the .XLSX reader searches for: PNT starts with P,
                ' NOR and EAS match by prefix, and ELV matches by exact name. DES fills no role
                ' there, so it is read back as description text.
                Dim PntTbl As DataTable = NewSet.Tables.Add("Points")
                PntTbl.Columns.Add("PNT", Type.GetType("System.String"))
                PntTbl.Columns.Add("NOR", Type.GetType("System.Double"))
                PntTbl.Columns.Add("EAS", Type.GetType("System.Double"))
                PntTbl.Columns.Add("ELV", Type.GetType("System.Double"))
                PntTbl.Columns.Add("DES", Type.GetType("System.String"))
                For Each PntDat As SurveyPoint In _PntLst
                    Dim PntRow As DataRow = PntTbl.Rows.Add
                    PntRow.Item(0) = PntDat.Point
                    PntRow.Item(1) = PntDat.Northing
                    PntRow.Item(2) = PntDat.Easting
                    PntRow.Item(3) = PntDat.Elevation
                    PntRow.Item(4) = PntDat.RawDescription
                Next
                SaveXLSx(NewSet, FilNam, True)
                NewSet.Clear()
                Export = True

        End Select

    End Function

    Private Function IsSequential(PntLst As List(Of SurveyPoint)) As Boolean
        ' True only when the names, converted by ToInteger, rise by exactly one from the first
        ' name in list order. Example: 5, 6, 7 gives True, while 5, 7 and 7, 6 give False. The
        ' list must hold at least one point, because Item(0) is read first.
        IsSequential = True
        Dim FirstPoint As Integer = ToInteger(PntLst.Item(0).Point)
        Dim NextPoint As Integer
        For Each PntPnt As SurveyPoint In PntLst
            NextPoint = ToInteger(PntPnt.Point)
            If NextPoint = FirstPoint Then
                FirstPoint += 1
            Else
                IsSequential = False
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' True for a .CSV file whose first line names a point, a northing and an easting column, as
    ''' the header-aware .CSV reader in Import finds them by the start of their names.
    ''' </summary>
    Private Function CsvHeader(FilNam As String) As Boolean
        If Not Path.GetExtension(FilNam).ToUpper.Equals(".CSV") Then Return False
        ' Only the first line is read; quotes are removed and the text is upper-cased before
        ' splitting on commas. Example: "Pt","North","East" counts as a header, while Id,N,E does
        ' not. An empty file gives an empty first line and False.
        Dim HedLst As New List(Of String)(If(File.ReadLines(FilNam).FirstOrDefault, "").ToUpper.Replace("""", "").Split(","))
        Return HedLst.Exists(Function(HedNam) HedNam.Trim.StartsWith("P")) AndAlso HedLst.Exists(Function(HedNam) HedNam.Trim.StartsWith("NOR")) AndAlso HedLst.Exists(Function(HedNam) HedNam.Trim.StartsWith("EAS"))
    End Function

    Private Sub UpdateExtents(AddPnt As Point3d)
        ' Each bound is widened independently, so the box may take its minimum northing from one
        ' point and its minimum easting from another. A NaN coordinate makes its bounds NaN from
        ' then on, since Math.Min and Math.Max return NaN for a NaN argument.
        _MinNor = Math.Min(_MinNor, AddPnt.Y)
        _MaxNor = Math.Max(_MaxNor, AddPnt.Y)
        _MinEas = Math.Min(_MinEas, AddPnt.X)
        _MaxEas = Math.Max(_MaxEas, AddPnt.X)
        _MinElv = Math.Min(_MinElv, AddPnt.Z)
        _MaxElv = Math.Max(_MaxElv, AddPnt.Z)
    End Sub

#Region "Binary File Structures"
    ''' <summary>
    ''' Read and written with FileGet and FilePut in Binary mode, which store fields in declaration
    ''' order without padding and give each VBFixedString field exactly its declared width: here 8 +
    ''' 3 × 32 = 104 bytes.
    ''' </summary>
    Private Structure SurvCADDAlphaHeader
        Dim Id As Double
        <VBFixedString(32)> Dim DatTim As String
        <VBFixedString(32)> Dim FilDes As String
        <VBFixedString(32)> Dim FilFmt As String
    End Structure

    ''' <summary>
    ''' 66 bytes: three 8-byte Doubles, a 32-byte description and a 10-byte id. The .CRD reader
    ''' tests the data length with Mod 66, so this layout and that number must change together.
    ''' </summary>
    Private Structure SurvCADDAlphaRecord
        Dim Nor As Double
        Dim Eas As Double
        Dim Elv As Double
        <VBFixedString(32)> Dim Des As String
        <VBFixedString(10)> Dim Id As String
    End Structure

    ''' <summary>
    ''' 56 bytes: three 8-byte Doubles and a 32-byte description. The numeric .CRD layout divides
    ''' the file length by Len of this structure.
    ''' </summary>
    Private Structure SurvCADDNumRecord
        Dim Nor As Double
        Dim Eas As Double
        Dim Elv As Double
        <VBFixedString(32)> Dim Des As String
    End Structure

    ''' <summary>
    ''' 38 bytes. Lst is declared before Fst, so the last-point number comes first in the file.
    ''' </summary>
    Private Structure TripodDataHeader
        <VBFixedString(10)> Dim Fil As String
        <VBFixedString(20)> Dim Fut As String
        Dim Lst As Integer
        Dim Fst As Integer
    End Structure

    ''' <summary>
    ''' 45 bytes: a 4-byte Integer, three 8-byte Doubles and a 17-byte description. The .CR5 reader
    ''' divides by 45 to count records.
    ''' </summary>
    Private Structure TripodDataRecord
        Dim Pnt As Integer
        Dim Nor As Double
        Dim Eas As Double
        Dim Elv As Double
        <VBFixedString(17)> Dim Des As String
    End Structure
#End Region

End Class
