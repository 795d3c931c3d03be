Option Strict Off
Imports System.Globalization

''' <summary>
''' Holds one triangulated surface: a point list, plus triangles and edges that refer to points by
''' zero-based position in that list, along with header text and a bounding box kept in six separate
''' min/max fields. Import fills these from a file format chosen by extension, and Export writes
''' them back out.
''' </summary>
Public Class TinFile
    Private _CreNam As String = ""
    Private _DesStr As String = ""
    Private _PrjCod As String = ""
    ''' <summary>
    ''' Defaults to the construction time; some importers replace it with the file's own date or
    ''' with Now.
    ''' </summary>
    Private _DatTim As Date = Now
    ''' <summary>
    ''' Edges, triangles and boundary entries hold zero-based positions in _PntLst, so removing or
    ''' reordering points shifts every later id they refer to.
    ''' </summary>
    Private _EdgLst As New List(Of TinSupport.TinEdge)
    Private _TriLst As New List(Of TinSupport.TinTriangle)
    ''' <summary>
    ''' Positions into _PntLst, read in this order by Boundary.
    ''' </summary>
    Private _BndLst As New List(Of Integer)
    Private _PntLst As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
    ''' <summary>
    ''' Set True by Import branches that finish reading and by every Export call. Import never sets
    ''' it back to False, so a reused instance keeps an earlier True even when a later import reads
    ''' nothing.
    ''' </summary>
    Private _ValSur As Boolean = False
    ''' <summary>
    ''' Unit code read only by Export's XML branch: 2 selects the imperial block, 6 the metric
    ''' block, and zero or less writes no Units element.
    ''' </summary>
    Private _InsUni As Integer = 0
    ''' <summary>
    ''' The min fields start at Double.MaxValue and the max fields at Double.MinValue, so the first
    ''' Math.Min or Math.Max against a real value replaces them. Until a header or a point sets
    ''' them, Extents returns an inverted box.
    ''' </summary>
    Private _MinEas As Double = Double.MaxValue
    Private _MinNor As Double = Double.MaxValue
    Private _MinElv As Double = Double.MaxValue
    Private _MaxEas As Double = Double.MinValue
    Private _MaxNor As Double = Double.MinValue
    Private _MaxElv As Double = Double.MinValue
    ''' <summary>
    ''' One record read from a .PNT file. Point holds the numeric label as text, and it is compared
    ''' with 7 numerically through the implicit conversions Option Strict Off allows.
    ''' </summary>
    Private Structure SvyPoint
        Public Point As String
        Public Easting As Double
        Public Northing As Double
        Public Elevation As Double
        Public Description As String
    End Structure
    ''' <summary>
    ''' Builds a new list on each call by looking up every _BndLst entry in _PntLst, so the order
    ''' follows _BndLst. An index past the end of Points throws ArgumentOutOfRangeException.
    ''' </summary>
    Public ReadOnly Property Boundary As List(Of Autodesk.AutoCAD.Geometry.Point3d)
        Get
            Dim BndPnt As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
            For Each Index As Integer In _BndLst
                BndPnt.Add(_PntLst(Index))
            Next
            Return BndPnt
        End Get
    End Property
    Public Property Creator() As String
        Get
            Return _CreNam
        End Get
        Set(ByVal value As String)
            _CreNam = value
        End Set
    End Property
    Public Property DateTime() As Date
        Get
            Return _DatTim
        End Get
        Set(ByVal value As Date)
            _DatTim = value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return _DesStr
        End Get
        Set(ByVal value As String)
            _DesStr = value
        End Set
    End Property
    ''' <summary>
    ''' The getter hands back the live list, so a caller's edits change this surface directly. The
    ''' setter replaces the list without checking its ids against Points.
    ''' </summary>
    Public Property Edges() As List(Of TinSupport.TinEdge)
        Get
            Return _EdgLst
        End Get
        Set(ByVal value As List(Of TinSupport.TinEdge))
            _EdgLst = value
        End Set
    End Property
    ''' <summary>
    ''' The getter packs the fields as X = easting, Y = northing, Z = elevation, and the setter
    ''' unpacks them in the same order, so a get followed by a set changes nothing.
    ''' </summary>
    Public Property Extents() As Autodesk.AutoCAD.DatabaseServices.Extents3d
        Get
            Dim MinPnt As New Autodesk.AutoCAD.Geometry.Point3d(_MinEas, _MinNor, _MinElv)
            Dim MaxPnt As New Autodesk.AutoCAD.Geometry.Point3d(_MaxEas, _MaxNor, _MaxElv)
            Return New Autodesk.AutoCAD.DatabaseServices.Extents3d(MinPnt, MaxPnt)
        End Get
        Set(ByVal value As Autodesk.AutoCAD.DatabaseServices.Extents3d)
            _MinEas = value.MinPoint.X
            _MinNor = value.MinPoint.Y
            _MinElv = value.MinPoint.Z
            _MaxEas = value.MaxPoint.X
            _MaxNor = value.MaxPoint.Y
            _MaxElv = value.MaxPoint.Z
        End Set
    End Property
    Public ReadOnly Property IsValid() As Boolean
        Get
            Return _ValSur
        End Get
    End Property
    ''' <summary>
    ''' Units starts at zero, so an XML export writes no Units element until Units is set.
    ''' </summary>
    Public Sub New()
        _InsUni = 0
    End Sub
    ''' <summary>
    ''' Keeps points whose X and Y lie inside LimExt, bounds included, and ignores Z. For example,
    ''' with limits (0,0)-(10,10) a point at (10, 5, 900) is kept and one at (10.1, 5, 0) is not. A
    ''' new list is built on each call.
    ''' </summary>
    Public ReadOnly Property Points(ByVal LimExt As Autodesk.AutoCAD.DatabaseServices.Extents3d) As List(Of Autodesk.AutoCAD.Geometry.Point3d)
        Get
            Dim LimLst As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
            For Each PntItm In _PntLst
                If PntItm.Y >= LimExt.MinPoint.Y And PntItm.Y <= LimExt.MaxPoint.Y AndAlso PntItm.X >= LimExt.MinPoint.X And PntItm.X <= LimExt.MaxPoint.X Then
                    LimLst.Add(PntItm)
                End If
            Next
            Return LimLst
        End Get
    End Property
    ''' <summary>
    ''' Returns the stored list itself. Appending points is harmless, but inserting or removing
    ''' points shifts the ids held by triangles and edges.
    ''' </summary>
    Public Property Points() As List(Of Autodesk.AutoCAD.Geometry.Point3d)
        Get
            Return _PntLst
        End Get
        Set(ByVal value As List(Of Autodesk.AutoCAD.Geometry.Point3d))
            _PntLst = value
        End Set
    End Property
    Public ReadOnly Property PointCount() As Integer
        Get
            Return _PntLst.Count
        End Get
    End Property
    Public Property ProjectCode() As String
        Get
            Return _PrjCod
        End Get
        Set(ByVal value As String)
            _PrjCod = value
        End Set
    End Property
    Public Property Triangles() As List(Of TinSupport.TinTriangle)
        Get
            Return _TriLst
        End Get
        Set(ByVal value As List(Of TinSupport.TinTriangle))
            _TriLst = value
        End Set
    End Property
    Public Property Units() As Integer
        Get
            Return _InsUni
        End Get
        Set(ByVal value As Integer)
            _InsUni = value
        End Set
    End Property
    ''' <summary>
    ''' Picks a parser from the extension; an unmatched extension reads nothing. ITF, TRM, MST02
    ''' points and the old MST layout replace their lists. The other branches add to the existing
    ''' lists, so their ids assume an empty instance. HdrOnl is honoured only by the ITF, MST and
    ''' TTM branches.
    ''' </summary>
    Public Sub Import(ByVal FilNam As String, Optional ByVal HdrOnl As Boolean = False)
        Dim StrTim As Date = Now
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading TIN File ... ", False)
        DotNetSupp.GenSystem.DoEvents()
        Dim CurSys As CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture 'Set Culture
        ' The culture is forced so that implicit string-to-number conversions under Option Strict
        ' Off parse '.' as the decimal separator whatever the user's locale is. It is put back
        ' near the end of Import.
        System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US") 'Set Culture to English US
        ' ToUpper makes the match case-insensitive. A name with no extension gives an empty string
        ' and falls through every branch.
        Dim FilExt As String = System.IO.Path.GetExtension(FilNam).ToUpper
        If FilExt = ".ADF" Then
            Dim AdfErr As String = ""
            ' The chosen file only locates the folder. The four fixed-name companion files in that
            ' folder are what gets read.
            Dim TinNod As String = System.IO.Path.GetDirectoryName(FilNam) & "\"
            Dim TinEnv As String = TinNod & "tdenv.adf"
            Dim TinEasNor As String = TinNod & "tnxy.adf"
            Dim TinElv As String = TinNod & "tnz.adf"
            Dim TinTri As String = TinNod & "tnod.adf"
            ' Each check overwrites the message, so when several files are missing only the last
            ' one checked is reported; TDENV wins over TNOD, TNZ and TNXY.
            If Not System.IO.File.Exists(TinEasNor) Then
                AdfErr = "TNXY.ADF File Not Found!"
            End If
            If Not System.IO.File.Exists(TinElv) Then
                AdfErr = "TNZ.ADF File Not Found!"
            End If
            If Not System.IO.File.Exists(TinTri) Then
                AdfErr = "TNOD.ADF File Not Found!"
            End If
            If Not System.IO.File.Exists(TinEnv) Then
                AdfErr = "TDENV.ADF File Not Found!"
            End If
            ' Parsing goes ahead only when none of the checks above stored a message.
            If DotNetSupp.GenStrings.IsInvalid(AdfErr) = True Then
                Dim NumNod As Integer = 0
                Dim NumTri As Integer = 0
                Dim LvlOff As Integer = 0
                'Get Info from Envelope File
                Using EnvRdr As New System.IO.BinaryReader(System.IO.File.Open(TinEnv, System.IO.FileMode.Open, System.IO.FileAccess.Read))
                    With EnvRdr
                        ' Envelope layout: node count, triangle count, four skipped Int32 values,
                        ' an Int32 kept in LvlOff, then minimum and maximum elevation as Singles,
                        ' 4 skipped bytes, and minimum easting, minimum northing, maximum easting
                        ' and maximum northing as Doubles. Every value passes through the
                        ' GenConvert endian helpers.
                        NumNod = DotNetSupp.GenConvert.EndianInt32(.ReadInt32)
                        NumTri = DotNetSupp.GenConvert.EndianInt32(.ReadInt32)
                        .ReadInt32()
                        .ReadInt32()
                        .ReadInt32()
                        .ReadInt32()
                        LvlOff = DotNetSupp.GenConvert.EndianInt32(.ReadInt32)
                        _MinElv = DotNetSupp.GenConvert.EndianSingle(.ReadSingle)
                        _MaxElv = DotNetSupp.GenConvert.EndianSingle(.ReadSingle)
                        .BaseStream.Seek(4, IO.SeekOrigin.Current)
                        _MinEas = DotNetSupp.GenConvert.EndianDouble(.ReadDouble)
                        _MinNor = DotNetSupp.GenConvert.EndianDouble(.ReadDouble)
                        _MaxEas = DotNetSupp.GenConvert.EndianDouble(.ReadDouble)
                        _MaxNor = DotNetSupp.GenConvert.EndianDouble(.ReadDouble)
                        .BaseStream.Seek(32, IO.SeekOrigin.Current)
                    End With
                End Using
                'Open up TIN files
                Dim ErrPnt As New List(Of Integer)
                Dim TmpNod As Double
                Dim TmpNor As Double
                Dim TmpElv As Single
                Using XyRdr As New System.IO.BinaryReader(System.IO.File.Open(TinEasNor, System.IO.FileMode.Open, System.IO.FileAccess.Read))
                    Using ZRdr As New System.IO.BinaryReader(System.IO.File.Open(TinElv, System.IO.FileMode.Open, System.IO.FileAccess.Read))
                        ' tnxy holds an easting/northing pair of Doubles per node and tnz holds
                        ' one Single elevation per node. They are read in lockstep, so node AryNum
                        ' pairs with elevation AryNum.
                        For AryNum As Integer = 0 To NumNod - 1
                            TmpNod = DotNetSupp.GenConvert.EndianDouble(XyRdr.ReadDouble)
                            TmpNor = DotNetSupp.GenConvert.EndianDouble(XyRdr.ReadDouble)
                            TmpElv = DotNetSupp.GenConvert.EndianSingle(ZRdr.ReadSingle)
                            ' Nodes whose elevation lies outside the envelope range are kept out
                            ' of _PntLst, and their file positions go into ErrPnt. Because AryNum
                            ' only rises, ErrPnt stays sorted ascending, which the BinarySearch
                            ' calls below depend on.
                            If DotNetSupp.GenDouble.Between(DotNetSupp.GenSingle.ToDouble(TmpElv), _MinElv, _MaxElv) = True Then
                                _PntLst.Add(New Autodesk.AutoCAD.Geometry.Point3d(TmpNod, TmpNor, TmpElv))
                            Else
                                ErrPnt.Add(AryNum)
                            End If
                        Next
                    End Using
                End Using
                Using TriRdr As New System.IO.BinaryReader(System.IO.File.Open(TinTri, System.IO.FileMode.Open, System.IO.FileAccess.Read))
                    Dim TmpTri As TinSupport.TinTriangle
                    With TriRdr
                        For AryNum As Integer = 0 To NumTri - 1
                            ' tnod stores three 1-based node numbers per triangle. Subtracting 1
                            ' puts them on the same zero-based numbering as AryNum and ErrPnt.
                            TmpTri.Id1 = DotNetSupp.GenConvert.EndianInt32(.ReadInt32) - 1
                            TmpTri.Id2 = DotNetSupp.GenConvert.EndianInt32(.ReadInt32) - 1
                            TmpTri.Id3 = DotNetSupp.GenConvert.EndianInt32(.ReadInt32) - 1
                            ' A triangle that touches any dropped node is discarded whole.
                            If ErrPnt.Contains(TmpTri.Id1) = False AndAlso ErrPnt.Contains(TmpTri.Id2) = False AndAlso ErrPnt.Contains(TmpTri.Id3) = False Then
                                'Each index drops by the skipped nodes before it (LvlOff when only the leading ones are),
                                'the complement BinarySearch returns for an index not in the list
                                TmpTri.Id1 = TmpTri.Id1 - (Not ErrPnt.BinarySearch(TmpTri.Id1))
                                ' Worked example: with ErrPnt = {1, 4} and a file id of 6,
                                ' BinarySearch returns Not 2 = -3. Not -3 is 2, so the id becomes
                                ' 4, the node's position in _PntLst once nodes 1 and 4 were
                                ' skipped.
                                TmpTri.Id2 = TmpTri.Id2 - (Not ErrPnt.BinarySearch(TmpTri.Id2))
                                TmpTri.Id3 = TmpTri.Id3 - (Not ErrPnt.BinarySearch(TmpTri.Id3))
                                ' Exchanging the first and third ids reverses the vertex order of
                                ' every triangle relative to the file.
                                DotNetSupp.GenSystem.SwapWith(TmpTri.Id1, TmpTri.Id3)
                                _TriLst.Add(TmpTri)
                            End If
                        Next
                    End With
                End Using
                _ValSur = True
            Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt, AdfErr, True)
            End If
        ElseIf FilExt = ".ITF" Then
            Using ItfRdr As New System.IO.BinaryReader(System.IO.File.Open(FilNam, IO.FileMode.Open, IO.FileAccess.Read))
                With ItfRdr
                    .BaseStream.Seek(0, IO.SeekOrigin.Begin)
                    ' Header layout: a 5-character version tag, point count, triangle count, byte
                    ' offset of the extents block, and project string length, followed by the
                    ' project string. The ITF branch of Export writes this same layout.
                    Dim VerStr As String = New String(.ReadChars(5))
                    Dim NumPnt As Integer = .ReadInt32
                    Dim NumTri As Integer = .ReadInt32
                    Dim FilPos As Integer = .ReadInt32
                    Dim PrjLen As Integer = .ReadInt32
                    Dim PrjTmp As String = New String(.ReadChars(PrjLen))
                    ' Project strings of 20 or more characters go through
                    ' Project.EvaluatePrjString; shorter ones are kept as read.
                    If PrjTmp.Length < 20 Then
                        _PrjCod = PrjTmp
                    Else
                        _PrjCod = Project.EvaluatePrjString(PrjTmp)
                    End If
                    ' FilPos is where the data after the project string begins. For TIN02 an
                    ' extents block comes first, in the order min easting, max northing, max
                    ' easting, min northing, then Single min and max elevation. For TIN01 the
                    ' points start right here.
                    .BaseStream.Seek(FilPos, System.IO.SeekOrigin.Begin)
                    ' The tag is compared upper-cased, so the lowercase tag that Export writes
                    ' still matches.
                    If VerStr.ToUpper = "TIN02" Then
                        _MinEas = .ReadDouble
                        _MaxNor = .ReadDouble
                        _MaxEas = .ReadDouble
                        _MinNor = .ReadDouble
                        _MinElv = .ReadSingle
                        _MaxElv = .ReadSingle
                    End If
                    If HdrOnl = False Then
                        Dim NodEas As Double
                        Dim NodNor As Double
                        Dim NodElv As Single
                        ' Point records are 20 bytes (two Doubles and a Single), so the starting
                        ' capacity is capped by what the remaining bytes could hold rather than
                        ' taken from the header count alone.
                        _PntLst = New List(Of Autodesk.AutoCAD.Geometry.Point3d)(CapacityFor(NumPnt, .BaseStream, 20))
                        For NumAdd As Integer = 0 To NumPnt - 1 'Add Points
                            NodEas = .ReadDouble
                            NodNor = .ReadDouble
                            NodElv = .ReadSingle
                            _PntLst.Add(New Autodesk.AutoCAD.Geometry.Point3d(NodEas, NodNor, NodElv))
                        Next
                        ' TIN01 files carry no extents, so they are computed from the loaded
                        ' points. With HdrOnl set, a TIN01 file leaves the extents untouched.
                        If VerStr.ToUpper = "TIN01" Then
                            Dim PntExt As Autodesk.AutoCAD.DatabaseServices.Extents3d = SupExtPoint3d.Extents(_PntLst)
                            With PntExt
                                _MinEas = .MinPoint.X
                                _MaxNor = .MaxPoint.Y
                                _MaxEas = .MaxPoint.X
                                _MinNor = .MinPoint.Y
                                _MinElv = .MinPoint.Z
                                _MaxElv = .MaxPoint.Z
                            End With
                        End If
                        ' Triangle records are 12 bytes: three UInt32 point positions, used as
                        ' zero-based ids with no adjustment.
                        _TriLst = New List(Of TinSupport.TinTriangle)(CapacityFor(NumTri, .BaseStream, 12))
                        Dim TmpTri As New TinSupport.TinTriangle
                        For NumAdd As Integer = 0 To NumTri - 1 'Add Triangles
                            TmpTri.Id1 = .ReadUInt32
                            TmpTri.Id2 = .ReadUInt32
                            TmpTri.Id3 = .ReadUInt32
                            _TriLst.Add(TmpTri)
                        Next
                    End If
                    .Close()
                    _ValSur = True
                End With
            End Using
        ElseIf FilExt = ".MST" Then
            'MapWorks Surface Tin
            Using MstRdr As New System.IO.BinaryReader(System.IO.File.OpenRead(FilNam), System.Text.Encoding.ASCII)
                With MstRdr
                    ' The MST02 tag is compared case-sensitively. Layout: Int16 description length
                    ' and text, a 14-character timestamp, six Double extents (min E, N, Z then max
                    ' E, N, Z), an Int32 point count with 24-byte points, then an Int32 triangle
                    ' count with three UInt32 ids each. This mirrors Export.
                    Dim VerStr As String = New String(.ReadChars(5))
                    If VerStr = "MST02" Then
                        Dim DesSiz As Int16 = .ReadInt16
                        _DesStr = New String(.ReadChars(DesSiz))
                        Dim DatTmp As String = New String(.ReadChars(14))
                        ' The 14 characters correspond to the yyyyMMddHHmmss text that Export
                        ' writes.
                        _DatTim = DotNetSupp.GenStrings.ToDate(DatTmp)
                        _MinEas = .ReadDouble
                        _MinNor = .ReadDouble
                        _MinElv = .ReadDouble
                        _MaxEas = .ReadDouble
                        _MaxNor = .ReadDouble
                        _MaxElv = .ReadDouble
                        Dim NumPnt As Integer = .ReadInt32
                        If HdrOnl = False Then
                            ' Points replace the list. Triangles below are appended to whatever
                            ' _TriLst already holds.
                            _PntLst = New List(Of Autodesk.AutoCAD.Geometry.Point3d)(CapacityFor(NumPnt, .BaseStream, 24))
                            Dim NodX As Double
                            Dim NodY As Double
                            Dim NodZ As Double
                            For NumAdd As Integer = 0 To NumPnt - 1 'Add Points
                                NodX = .ReadDouble
                                NodY = .ReadDouble
                                NodZ = .ReadDouble
                                _PntLst.Add(New Autodesk.AutoCAD.Geometry.Point3d(NodX, NodY, NodZ))
                            Next
                            ' The triangle count sits after the point block, so it is read only
                            ' when points were read. A header-only read stops at the point count.
                            Dim NumTri As Integer = .ReadInt32
                            Dim TriNod As New TinSupport.TinTriangle
                            For NumItr As Integer = 0 To NumTri - 1
                                TriNod.Id1 = .ReadUInt32
                                TriNod.Id2 = .ReadUInt32
                                TriNod.Id3 = .ReadUInt32
                                _TriLst.Add(TriNod)
                            Next
                        End If
                        .Close()
                        _ValSur = True
                    Else
                        ' Any other tag is read as the older fixed-record layout through the
                        ' Visual Basic numbered-file functions, and the BinaryReader's handle is
                        ' closed before the file is reopened by number.
                        .Close()
                        'Old TIN File Structure
                        Dim SurHdr As New TinSupport.OldHeader
                        Dim SurNum As Integer = FreeFile()
                        FileOpen(SurNum, FilNam, OpenMode.Binary) 'Open File
                        ' FileGet fills the OldHeader structure from the start of the file.
                        ' SetVarsFromHeader then copies its description, project code, date and
                        ' extents into the fields.
                        FileGet(SurNum, SurHdr) 'Load Header
                        SetVarsFromHeader(SurHdr)
                        If HdrOnl = False Then
                            Dim AddPnt As New Autodesk.AutoCAD.Geometry.Point3d
                            ' Record arrays are read only when the header text matches and the
                            ' three counts are non-negative and together no larger than the file
                            ' length in bytes. This loose bound keeps a corrupt count from sizing
                            ' huge arrays. Otherwise only the header fields are kept, and the
                            ' surface is still marked valid below.
                            If SurHdr.HdrStr = "MapWorks Surface Tin" AndAlso SurHdr.NumPts >= 0 AndAlso SurHdr.NumEdg >= 0 AndAlso SurHdr.NumTri >= 0 AndAlso _
                                CLng(SurHdr.NumPts) + CLng(SurHdr.NumEdg) + CLng(SurHdr.NumTri) <= LOF(SurNum) Then
                                'New Tin Structure
                                Dim PntAry(SurHdr.NumPts - 1) As TinSupport.PointD3
                                ' Declaring upper bound count - 1 makes a count of zero yield an
                                ' empty array. FileGet then reads the points, edges and triangles
                                ' in that order from the current file position.
                                Dim EdgAry(SurHdr.NumEdg - 1) As TinSupport.OldEdge
                                Dim TriAry(SurHdr.NumTri - 1) As TinSupport.OldTriangle
                                FileGet(SurNum, PntAry) 'Load Points
                                FileGet(SurNum, EdgAry) 'Load Edges
                                FileGet(SurNum, TriAry) 'Load Triangles
                                _PntLst = New List(Of Autodesk.AutoCAD.Geometry.Point3d)(SurHdr.NumPts)
                                For PntItr As Integer = 0 To SurHdr.NumPts - 1 'Add Points
                                    AddPnt = New Autodesk.AutoCAD.Geometry.Point3d(PntAry(PntItr).X, PntAry(PntItr).Y, PntAry(PntItr).Z)
                                    _PntLst.Add(AddPnt)
                                Next
                                'Store Edge ID's, Index Id's begin at 0
                                _EdgLst = New List(Of TinSupport.TinEdge)(SurHdr.NumEdg)
                                Dim TinEdg As TinSupport.TinEdge
                                For EdgItr As Integer = 0 To SurHdr.NumEdg - 1
                                    TinEdg.Id1 = EdgAry(EdgItr).Id1
                                    TinEdg.Id2 = EdgAry(EdgItr).Id2
                                    _EdgLst.Add(TinEdg)
                                Next
                                _TriLst = New List(Of TinSupport.TinTriangle)(SurHdr.NumTri)
                                Dim TinTri As TinSupport.TinTriangle
                                For TriItr As Integer = 0 To SurHdr.NumTri - 1
                                    TinTri.Id1 = TriAry(TriItr).Id1
                                    TinTri.Id2 = TriAry(TriItr).Id2
                                    TinTri.Id3 = TriAry(TriItr).Id3
                                    _TriLst.Add(TinTri)
                                Next
                            End If
                        End If
                        FileClose(SurNum) 'Close File
                        _ValSur = True
                    End If
                End With
            End Using
        ElseIf FilExt = ".NET" Then
            Dim UseFmt As String = ""
            Dim CurNod As New Autodesk.AutoCAD.Geometry.Point3d
            Dim ModLin As String
            Dim LinAry As List(Of String)
            Dim TypLst As New List(Of String)(New String() {"NODES", "EDGES", "TRIANGLES"})
            Dim CurEdg As TinSupport.TinEdge
            Dim CurIdx As Integer
            Dim CurTri As TinSupport.TinTriangle
            Using NetRdr As New System.IO.StreamReader(FilNam, System.Text.Encoding.Default)
                With NetRdr
                    ' A bare NODES, EDGES or TRIANGLES line switches the section. Every other line
                    ' is a record whose first field is its number; records before any section line
                    ' parse that field and are otherwise ignored.
                    While .Peek >= 0
                        ModLin = .ReadLine.Trim.ToUpper
                        If TypLst.Contains(ModLin) Then
                            UseFmt = ModLin
                        Else
                            ' Fields are split on single spaces after StripDouble. The pieces
                            ' become numbers through implicit conversion under Option Strict Off,
                            ' using the en-US culture set above.
                            ModLin = DotNetSupp.GenStrings.StripDouble(ModLin)
                            LinAry = New List(Of String)(ModLin.Split(" "))
                            CurIdx = LinAry(0)
                            Select Case UseFmt
                                Case "NODES"
                                    ' Node records are number, easting, northing, elevation. The
                                    ' node number is not used as an index, so nodes must appear in
                                    ' order for the 1-based edge references to land on the right
                                    ' points.
                                    Dim NodEas As Double = LinAry(1)
                                    Dim NodNor As Double = LinAry(2)
                                    Dim NodElv As Double = LinAry(3)
                                    CurNod = New Autodesk.AutoCAD.Geometry.Point3d(NodEas, NodNor, NodElv)
                                    UpdateExtents(CurNod)
                                    _PntLst.Add(CurNod)
                                Case "EDGES"
                                    CurEdg = Nothing
                                    ' Edge records give 1-based node numbers, which are stored
                                    ' zero-based. Int is True unless the fourth field is 1. For
                                    ' example, '5 3 7 1' gives Id1 = 2, Id2 = 6, Int = False.
                                    CurEdg.Id1 = LinAry(1) - 1
                                    CurEdg.Id2 = LinAry(2) - 1
                                    CurEdg.Int = (LinAry(3) - 1) <> 0
                                    _EdgLst.Add(CurEdg)
                                Case "TRIANGLES"
                                    Dim TmpLst As New List(Of Integer)
                                    Dim TmpEdg As TinSupport.TinEdge
                                    ' Triangle records name three 1-based edge numbers that index
                                    ' _EdgLst, so the edges section must come first. The distinct
                                    ' node ids of those edges are gathered; for example, edges
                                    ' (0,1), (1,2), (2,0) give {0, 1, 2}.
                                    For LinCnt As Integer = 1 To 3
                                        TmpEdg = _EdgLst(LinAry(LinCnt) - 1)
                                        If TmpLst.Contains(TmpEdg.Id1) = False Then TmpLst.Add(TmpEdg.Id1)
                                        If TmpLst.Contains(TmpEdg.Id2) = False Then TmpLst.Add(TmpEdg.Id2)
                                    Next
                                    ' Edges that do not close a triangle give other than three
                                    ' distinct nodes, and the record is dropped.
                                    If TmpLst.Count = 3 Then 'Should equal 3
                                        Dim TmpPtc As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
                                        TmpPtc.Add(_PntLst(TmpLst(0)))
                                        TmpPtc.Add(_PntLst(TmpLst(1)))
                                        TmpPtc.Add(_PntLst(TmpLst(2)))
                                        ' Triples that SupExtPoint3d.Clockwise reports as
                                        ' clockwise are reversed, so all stored triangles share
                                        ' one winding.
                                        If SupExtPoint3d.Clockwise(TmpPtc) = True Then TmpLst.Reverse()
                                        CurTri = New TinSupport.TinTriangle
                                        CurTri.Id1 = TmpLst(0)
                                        CurTri.Id2 = TmpLst(1)
                                        CurTri.Id3 = TmpLst(2)
                                        _TriLst.Add(CurTri)
                                    End If
                            End Select
                        End If
                    End While
                    .Close()
                    _DesStr = "Imported .NET file " & FilNam
                End With
            End Using
            _ValSur = True
        ElseIf FilExt = ".TIN" Then
            'Carlson TIN File Type
            Dim PntFil As String = System.IO.Path.ChangeExtension(FilNam, ".PNT")
            ' A same-named .PNT file selects the fixed-record reader. Without one, the chunked
            ' binary reader further down is tried.
            If System.IO.File.Exists(PntFil) = True Then
                'What we have here is an American Survey Carlson TIN File
                'With the corresponding .PNT File, which was probably brought
                'In from a .CSV
                Dim NumPnt As Integer = (FileLen(PntFil) - 30) / 30
                Dim SvyLst As New List(Of SvyPoint)
                'Load Points
                Dim TmpPnt As SvyPoint
                Dim EasVal As Double
                Dim NorVal As Double
                Dim ElvVal As Double
                Dim LabNum As Integer
                Dim DesNum As Short
                Dim DesStr As String
                Dim PntNum As Integer = FreeFile()
                FileOpen(PntNum, PntFil, OpenMode.Binary)
                ' InputString consumes the 30-byte header, leaving the file position on the first
                ' record.
                DesStr = InputString(PntNum, 30)
                For LoadReady As Integer = 0 To NumPnt - 1
                    FileGet(PntNum, EasVal)
                    FileGet(PntNum, NorVal)
                    FileGet(PntNum, ElvVal)
                    FileGet(PntNum, LabNum)
                    FileGet(PntNum, DesNum)
                    TmpPnt = Nothing
                    TmpPnt.Point = LabNum
                    TmpPnt.Northing = NorVal
                    TmpPnt.Easting = EasVal
                    TmpPnt.Elevation = ElvVal
                    TmpPnt.Description = DesNum.ToString
                    SvyLst.Add(TmpPnt)
                Next
                FileClose(PntNum)
                'Store Survey Points
                For AddPnt As Integer = 0 To NumPnt - 1
                    ' Labels of 7 and below are skipped. Kept points enter _PntLst in file order,
                    ' so the triangle ids below, shifted down by 8, name the right point only when
                    ' the kept labels run 8, 9, 10 ... without gaps.
                    If SvyLst(AddPnt).Point > 7 Then
                        Dim CarPnt As New Autodesk.AutoCAD.Geometry.Point3d(SvyLst(AddPnt).Easting, SvyLst(AddPnt).Northing, SvyLst(AddPnt).Elevation)
                        UpdateExtents(CarPnt)
                        _PntLst.Add(CarPnt)
                    End If
                Next
                'Store Triangle ID's, Index Id's begin at 0
                Dim NumTri As Integer = 0
                Dim TriNum As Integer = FreeFile()
                Dim UniVer As Double
                ' Visual Basic file positions start at 1, so position 1 is the first byte. The
                ' header holds a Double units value, an Int32 triangle count, and six Doubles read
                ' straight into the extent fields.
                FileOpen(TriNum, FilNam, OpenMode.Binary)
                Seek(TriNum, 1)
                FileGet(TriNum, UniVer) 'Units
                FileGet(TriNum, NumTri)
                FileGet(TriNum, _MinEas)
                FileGet(TriNum, _MinNor)
                FileGet(TriNum, _MaxEas)
                FileGet(TriNum, _MaxNor)
                FileGet(TriNum, _MinElv)
                FileGet(TriNum, _MaxElv)
                'Start Triangle Reads
                Dim Juk As String
                ' Triangle records start at position 472 (byte offset 471). Each is three Int32
                ' labels followed by 19 bytes consumed by InputString, 31 bytes in all.
                Seek(TriNum, 472)
                ' The file-length test below ends the loop, not NumTri; the large upper limit only
                ' caps the number of passes.
                For ConCnt As Integer = 1 To 1000000000
                    Dim Id1 As Integer
                    Dim Id2 As Integer
                    Dim Id3 As Integer
                    FileGet(TriNum, Id1)
                    FileGet(TriNum, Id2)
                    FileGet(TriNum, Id3)
                    ' Triangles that touch a label of 7 or below are skipped. The others map
                    ' labels to ids by subtracting 8, so label 8 becomes point 0 and label 20
                    ' becomes point 12.
                    If Id1 > 7 And Id2 > 7 And Id3 > 7 Then
                        Dim TmpTri As New TinSupport.TinTriangle
                        TmpTri.Id1 = Id1 - 7 - 1
                        TmpTri.Id2 = Id2 - 7 - 1
                        TmpTri.Id3 = Id3 - 7 - 1
                        _TriLst.Add(TmpTri)
                    End If
                    Juk = InputString(TriNum, 19)
                    If Seek(TriNum) >= LOF(TriNum) Then Exit For
                Next
                FileClose(TriNum)
                _ValSur = True
            Else
                Dim CarLst As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
                Using ItrTin As New System.IO.BinaryReader(System.IO.File.Open(FilNam, System.IO.FileMode.Open, System.IO.FileAccess.Read))
                    With ItrTin
                        ' A file that begins with TKPG is not parsed at all and stays invalid. Any
                        ' other file is reread from byte 0 as a run of chunks.
                        Dim STRTMP As Byte() = ItrTin.ReadBytes(4)
                        Dim STRCHK As String = System.Text.Encoding.ASCII.GetString(STRTMP)
                        If STRCHK.Equals("TKPG") = False Then
                            ItrTin.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)
                            With ItrTin
                                While .PeekChar <> -1
                                    ' Each chunk opens with a type byte, a byte giving the skip
                                    ' length for unknown types, and a byte used as the comment
                                    ' length. For point and triangle chunks that third byte is
                                    ' also the first byte of the leading Int32, hence the one-byte
                                    ' step back.
                                    Dim CHKTYP As Integer = .ReadByte
                                    Dim ADDLEN As Integer = .ReadByte
                                    Dim CHKLEN As Integer = .ReadByte
                                    Select Case CHKTYP
                                        Case 0 'This Is The Comment Block
                                            ' The comment chunk always occupies 254 bytes after
                                            ' its lead bytes. Only the first CHKLEN characters,
                                            ' with NULs removed, are tested for the marker text. A
                                            ' mismatch stops reading, yet the surface is still
                                            ' marked valid after the loop.
                                            Dim CTHBLK As Byte() = .ReadBytes(254)
                                            Dim CTHSTR As String = System.Text.Encoding.ASCII.GetString(CTHBLK)
                                            CTHSTR = CTHSTR.Substring(0, CHKLEN).Replace(Chr(0), "")
                                            If CTHSTR.StartsWith("Carlson DTM") Then
                                                'Great, this is the Carlson format
                                            Else
                                                'Abort Mission!
                                                Exit While
                                            End If
                                        Case 1 'This is a vertex point
                                            'Get Point Number, 
                                            .BaseStream.Seek(-1, System.IO.SeekOrigin.Current)
                                            ' Point chunk: an Int32 point number, then easting,
                                            ' northing and elevation as Doubles. Points are stored
                                            ' in chunk order, and the number itself is not used as
                                            ' an index.
                                            Dim CarNum As Long = .ReadInt32
                                            Dim CarEas As Double = .ReadDouble
                                            Dim CarNor As Double = .ReadDouble
                                            Dim CarElv As Double = .ReadDouble
                                            Dim CarPnt As New Autodesk.AutoCAD.Geometry.Point3d(CarEas, CarNor, CarElv)
                                            UpdateExtents(CarPnt)
                                            _PntLst.Add(CarPnt)
                                        Case 4 'This is a triangle
                                            .BaseStream.Seek(-1, System.IO.SeekOrigin.Current)
                                            Dim CarTri As New TinSupport.TinTriangle
                                            ' Triangle chunk: three 1-based point numbers stored
                                            ' zero-based, then one trailing byte that is read but
                                            ' not stored.
                                            CarTri.Id1 = .ReadInt32 - 1
                                            CarTri.Id2 = .ReadInt32 - 1
                                            CarTri.Id3 = .ReadInt32 - 1
                                            Dim CarInt As Byte = .ReadByte
                                            _TriLst.Add(CarTri)
                                        Case Else
                                            ' Unknown chunk: stepping back one byte and skipping
                                            ' ADDLEN bytes means ADDLEN counts from the third lead
                                            ' byte, so the whole chunk spans 2 + ADDLEN bytes.
                                            .BaseStream.Seek(-1, System.IO.SeekOrigin.Current)
                                            .ReadBytes(ADDLEN)
                                    End Select
                                End While
                                _ValSur = True
                            End With
                        End If
                        .Close()
                    End With
                End Using
            End If
        ElseIf FilExt = ".TN3" Then
            Dim TmpCod As Integer = FreeFile()
            FileOpen(TmpCod, FilNam, OpenMode.Binary, OpenAccess.Read)
            ' The first 256 characters are read only to test the header text.
            Dim TmpStr As String = InputString(TmpCod, 256)
            FileClose(TmpCod)
            ' The header is matched case-insensitively. The other recognised header below reads
            ' nothing and leaves the surface invalid.
            If TmpStr.ToUpper.StartsWith("TIN TRIANGLES") Then
                'ASCII Triangle Names (Cool)
                Using Tn3Rdr As New System.IO.StreamReader(FilNam, System.Text.Encoding.Default)
                    With Tn3Rdr
                        'Figure 4 Second String
                        Dim RemStr As String = .ReadLine.Trim.ToUpper
                        Do While .Peek >= 0
                            Dim TmpTri As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
                            RemStr = .ReadLine().Trim.ToUpper
                            ' Each letter is joined to its number so that a vertex becomes one
                            ' token such as N402.402',E205.607',Z3860.764'. The three tokens are
                            ' then separated by spaces after StripDouble.
                            RemStr = DotNetSupp.GenStrings.StripDouble(RemStr.Replace("N ", "N").Replace("E ", "E").Replace("Z ", "Z"))
                            'Should result in N...,E...,Z
                            Dim TriVer As New List(Of String)(RemStr.Split(" "))
                            ' A line that does not split into exactly three tokens adds no
                            ' triangle.
                            If TriVer.Count = 3 Then
                                'This should result in N...
                                For AddVer As Integer = 0 To TriVer.Count - 1
                                    Dim VerNor As Double = 0.0
                                    Dim VerEas As Double = 0.0
                                    Dim VerElv As Double = 0.0
                                    ' Each token splits on commas. Apostrophes are removed and the
                                    ' first letter picks the coordinate, so N402.402 sets the
                                    ' northing to 402.402. A letter missing from the token leaves
                                    ' that coordinate at 0.
                                    Dim VerSub As New List(Of String)(TriVer(AddVer).ToUpper.Split(","))
                                    For Each SubTmp As String In VerSub
                                        SubTmp = SubTmp.Replace("'", "")
                                        Select Case SubTmp.Substring(0, 1)
                                            Case "N"
                                                VerNor = DotNetSupp.GenStrings.ToDouble(SubTmp.Substring(1))
                                            Case "E"
                                                VerEas = DotNetSupp.GenStrings.ToDouble(SubTmp.Substring(1))
                                            Case "Z"
                                                VerElv = DotNetSupp.GenStrings.ToDouble(SubTmp.Substring(1))
                                        End Select
                                    Next
                                    Dim CurPnt As New Autodesk.AutoCAD.Geometry.Point3d(VerEas, VerNor, VerElv)
                                    UpdateExtents(CurPnt)
                                    TmpTri.Add(CurPnt)
                                Next
                            End If
                            Dim CurTri As TinSupport.TinTriangle
                            If TmpTri.Count = 3 Then
                                ' CheckAdd is called for each vertex before the lookups. IndexOf
                                ' returns the first entry equal to a vertex, so a corner shared by
                                ' neighbouring triangles resolves to one id as long as it is
                                ' stored only once.
                                SupExtPoint3d.CheckAdd(_PntLst, TmpTri(0))
                                SupExtPoint3d.CheckAdd(_PntLst, TmpTri(1))
                                SupExtPoint3d.CheckAdd(_PntLst, TmpTri(2))
                                CurTri = Nothing
                                CurTri.Id1 = _PntLst.IndexOf(TmpTri(0))
                                CurTri.Id2 = _PntLst.IndexOf(TmpTri(1))
                                CurTri.Id3 = _PntLst.IndexOf(TmpTri(2))
                                _TriLst.Add(CurTri)
                            End If
                        Loop
                        .Close()
                        _DesStr = "Imported ASCII .TN3 file " & FilNam
                        _DatTim = Now
                    End With
                End Using
                _ValSur = True
            ElseIf TmpStr.ToUpper.StartsWith("TOPCON TN3") Then

            End If
        ElseIf FilExt = ".TRM" Then
            'TerraModel Surface File
            'TerraSurveyor Surface File
            Dim ConFce As Double = IIf(Project.SystemDetails("").UniVal = SupExtUnits.UnitEnum.Meter, 1.0, 3.28083333)
            ' ConFce is 1.0 when the project units are meters and 3.28083333 (feet per meter)
            ' otherwise. It multiplies every coordinate read below.
            Using TrmRdr As New System.IO.BinaryReader(System.IO.File.Open(FilNam, IO.FileMode.Open, IO.FileAccess.Read))
                With TrmRdr
                    .BaseStream.Seek(0, IO.SeekOrigin.Begin)
                    Dim VerTyp As String = New String(.ReadChars(32))
                    ' When the 32-character signature matches, the point and triangle counts sit
                    ' as Int32 values at byte 80 and records start at byte 100. Any other
                    ' signature leaves the surface invalid.
                    If VerTyp.StartsWith("GEO_POINT TRMFIL,V1.0") Then
                        .BaseStream.Seek(80, IO.SeekOrigin.Begin)
                        Dim NumPnt As Integer = .ReadInt32
                        Dim NumTri As Integer = .ReadInt32
                        .BaseStream.Seek(100, IO.SeekOrigin.Begin)
                        ' Point records are 33 bytes (a code byte, two Int32 values and three
                        ' Doubles) and triangle records are 24 bytes (six Int32 values), which
                        ' sets the two capacity caps.
                        _PntLst = New List(Of Autodesk.AutoCAD.Geometry.Point3d)(CapacityFor(NumPnt, .BaseStream, 33))
                        _TriLst = New List(Of TinSupport.TinTriangle)(CapacityFor(NumTri, .BaseStream, 24))
                        Dim TmpCde As Byte 'Monotonically Increasing Point Code
                        Dim PntNum As Integer
                        Dim PntDef As Integer
                        Dim EleVal As Double, NorVal As Double, EasVal As Double
                        For PntCnt As Integer = 0 To NumPnt - 1
                            TmpCde = .ReadByte 'Monotonically Increasing Point Code
                            PntNum = .ReadInt32 'Point Number
                            PntDef = .ReadInt32 'Point Definition
                            ' Coordinates are stored northing first, so they are swapped into
                            ' easting, northing order for the Point3d.
                            NorVal = .ReadDouble * ConFce
                            EasVal = .ReadDouble * ConFce
                            EleVal = .ReadDouble * ConFce
                            _PntLst.Add(New Autodesk.AutoCAD.Geometry.Point3d(EasVal, NorVal, EleVal))
                            _MinEas = Math.Min(_MinEas, EasVal)
                            _MinNor = Math.Min(_MinNor, NorVal)
                            _MinElv = Math.Min(_MinElv, EleVal)
                            _MaxEas = Math.Max(_MaxEas, EasVal)
                            _MaxNor = Math.Max(_MaxNor, NorVal)
                            _MaxElv = Math.Max(_MaxElv, EleVal)
                        Next
                        For TriCnt As Integer = 0 To NumTri - 1
                            ' The first three fields only advance the stream; the last three are
                            ' 1-based point numbers, stored zero-based.
                            Dim TriCde As Integer = .ReadInt32
                            Dim TriNum As Integer = .ReadInt32
                            Dim TriPnt As Integer = .ReadInt32
                            Dim TriP01 As Integer = .ReadInt32 - 1
                            Dim TriP02 As Integer = .ReadInt32 - 1
                            Dim TriP03 As Integer = .ReadInt32 - 1
                            Dim TmpTri As New TinSupport.TinTriangle
                            Dim TmpPnt As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
                            TmpPnt.Add(_PntLst(TriP01))
                            TmpPnt.Add(_PntLst(TriP02))
                            TmpPnt.Add(_PntLst(TriP03))
                            ' A clockwise triangle has its first and third vertices exchanged, so
                            ' every stored triangle shares one winding. A point number outside the
                            ' loaded list throws at the lookups above.
                            If SupExtPoint3d.Clockwise(TmpPnt) = False Then
                                TmpTri.Id1 = TriP01
                                TmpTri.Id2 = TriP02
                                TmpTri.Id3 = TriP03
                            Else
                                TmpTri.Id1 = TriP03
                                TmpTri.Id2 = TriP02
                                TmpTri.Id3 = TriP01
                            End If
                            _TriLst.Add(TmpTri)
                        Next
                        _ValSur = True
                    End If
                    .Close()
                End With
            End Using
        ElseIf FilExt = ".TS" Then
            'GoCAD TSurf File
            Using TsRdr As New System.IO.StreamReader(FilNam, System.Text.Encoding.Default)
                With TsRdr
                    .BaseStream.Seek(0, IO.SeekOrigin.Begin)
                    ' The first line must start with the TSurf header, in any case. Otherwise
                    ' nothing is read and the surface stays invalid.
                    Dim FilTyp As String = .ReadLine.Trim.ToUpper
                    If FilTyp.StartsWith("GOCAD TSURF") Then
                        Dim VerLst As New Dictionary(Of Integer, Integer)
                        Dim ModLin As String
                        Dim VerStr As String
                        Dim VerARy As List(Of String)
                        Dim TmpPnt As Autodesk.AutoCAD.Geometry.Point3d
                        Dim TmpTri As TinSupport.TinTriangle
                        Dim TinBod As String
                        Dim TinARy As List(Of String)
                        Do While .Peek >= 0
                            ModLin = .ReadLine.Trim.ToUpper
                            ' VRTX lines give a file vertex id and then X, Y, Z. VerLst maps that
                            ' id to the point's position in _PntLst, so ids need not be
                            ' contiguous; a repeated id makes Dictionary.Add throw.
                            If ModLin.StartsWith("VRTX") = True Then
                                VerStr = ModLin.Substring(4).Trim
                                VerARy = New List(Of String)(VerStr.Split(" "))
                                TmpPnt = New Autodesk.AutoCAD.Geometry.Point3d(VerARy(1), VerARy(2), VerARy(3))
                                VerLst.Add(DotNetSupp.GenStrings.ToInteger(VerARy(0)), _PntLst.Count)
                                _PntLst.Add(TmpPnt)
                                UpdateExtents(TmpPnt)
                            ElseIf ModLin.StartsWith("TRGL") = True Then
                                TinBod = ModLin.Substring(4).Trim
                                TinARy = New List(Of String)(TinBod.Split(" "))
                                TmpTri = Nothing
                                ' TRGL ids are looked up through VerLst, so a triangle that names
                                ' an undefined vertex throws KeyNotFoundException.
                                TmpTri.Id1 = VerLst(DotNetSupp.GenStrings.ToInteger(TinARy(0)))
                                TmpTri.Id2 = VerLst(DotNetSupp.GenStrings.ToInteger(TinARy(1)))
                                TmpTri.Id3 = VerLst(DotNetSupp.GenStrings.ToInteger(TinARy(2)))
                                _TriLst.Add(TmpTri)
                            End If
                        Loop
                        .Close()
                        _DesStr = "Imported GoCAD .TS file " & FilNam
                        _DatTim = Now
                        _ValSur = True
                    End If
                End With
            End Using
        ElseIf FilExt = ".TTM" Then
            'Get header information
            Using TtmRdr As New System.IO.BinaryReader(System.IO.File.Open(FilNam, System.IO.FileMode.Open, System.IO.FileAccess.Read))
                With TtmRdr
                    ' Header: major and minor version bytes, a 20-character date, a 32-character
                    ' description, three unit bytes, base northing and easting, then min northing,
                    ' min easting, max northing and max easting as Doubles. The TTM branch of
                    ' Export writes this same sequence.
                    Dim VerMaj As Byte = .ReadByte
                    Dim VerMin As Byte = .ReadByte
                    Dim DateStr As String = New String(.ReadChars(20))
                    Dim DescStr As String = New String(.ReadChars(32))
                    Dim TnlUni As Byte = .ReadByte
                    Dim BasUni As Byte = .ReadByte
                    Dim AreUni As Byte = .ReadByte
                    Dim BasNor As Double = .ReadDouble
                    Dim BasEas As Double = .ReadDouble
                    _MinNor = .ReadDouble
                    _MinEas = .ReadDouble
                    _MaxNor = .ReadDouble
                    _MaxEas = .ReadDouble
                    ' Four size bytes follow: coordinate width (4 Single, 8 Double), elevation
                    ' width, face id width (2 Int16, 4 Int32) and one more. Then come four blocks,
                    ' for vertices, faces, edges and the base record, each described by an Int32
                    ' offset, an Int32 count and an Int16 record length.
                    Dim VerTyp As Byte = .ReadByte
                    Dim FacTyp As Byte = .ReadByte
                    Dim FacVer As Byte = .ReadByte
                    Dim FacSiz As Byte = .ReadByte
                    Dim VerOff As Integer = .ReadInt32
                    Dim VerNum As Integer = .ReadInt32
                    Dim VerLen As Integer = .ReadInt16
                    Dim FacOff As Integer = .ReadInt32
                    Dim FacNum As Integer = .ReadInt32
                    Dim FacLen As Integer = .ReadInt16
                    Dim EdgOff As Integer = .ReadInt32
                    Dim EdgNum As Integer = .ReadInt32
                    Dim EdgLen As Integer = .ReadInt16
                    Dim BasOff As Integer = .ReadInt32
                    Dim BasNum As Integer = .ReadInt32
                    Dim BasLen As Integer = .ReadInt16
                    'Now we have a place to start
                    _MinElv = Double.MaxValue
                    _MaxElv = Double.MinValue
                    ' The header carries no elevations, so the elevation range restarts from the
                    ' sentinels and is widened per vertex. With HdrOnl set it stays inverted.
                    If HdrOnl = False Then
                        'Read Vertex Structure
                        Dim Eas As Double, Nor As Double, Elv As Double
                        ' Vertices are stored relative to the base point: the northing and easting
                        ' offsets are added to BasNor and BasEas, while elevation is absolute. A
                        ' size byte other than 4 or 8 reads nothing for that field and reuses the
                        ' previous value.
                        .BaseStream.Seek(VerOff, System.IO.SeekOrigin.Begin)
                        For AddVer As Integer = 1 To VerNum
                            Select Case VerTyp
                                Case 4
                                    Nor = BasNor + .ReadSingle
                                    Eas = BasEas + .ReadSingle
                                Case 8
                                    Nor = BasNor + .ReadDouble
                                    Eas = BasEas + .ReadDouble
                            End Select
                            Select Case FacTyp
                                Case 4
                                    Elv = .ReadSingle
                                Case 8
                                    Elv = .ReadDouble
                            End Select
                            _PntLst.Add(New Autodesk.AutoCAD.Geometry.Point3d(Eas, Nor, Elv))
                            _MinElv = Math.Min(_MinElv, Elv)
                            _MaxElv = Math.Max(_MaxElv, Elv)
                        Next
                        'Read Face Structure
                        Dim PntR1 As Integer, PntR2 As Integer, PntR3 As Integer
                        Dim EdgR1 As Integer, EdgR2 As Integer, EdgR3 As Integer
                        .BaseStream.Seek(FacOff, System.IO.SeekOrigin.Begin)
                        ' Face records hold three 1-based vertex numbers, stored zero-based,
                        ' followed by three more values that are read into EdgR1 to EdgR3 and not
                        ' kept.
                        For AddFac As Integer = 1 To FacNum
                            Select Case FacVer
                                Case 2
                                    PntR1 = .ReadInt16
                                    PntR2 = .ReadInt16
                                    PntR3 = .ReadInt16
                                    EdgR1 = .ReadInt16
                                    EdgR2 = .ReadInt16
                                    EdgR3 = .ReadInt16
                                Case 4
                                    PntR1 = .ReadInt32
                                    PntR2 = .ReadInt32
                                    PntR3 = .ReadInt32
                                    EdgR1 = .ReadInt32
                                    EdgR2 = .ReadInt32
                                    EdgR3 = .ReadInt32
                            End Select
                            Dim CurTri As New TinSupport.TinTriangle
                            CurTri.Id1 = PntR1 - 1
                            CurTri.Id2 = PntR2 - 1
                            CurTri.Id3 = PntR3 - 1
                            _TriLst.Add(CurTri)
                        Next
                        'Read Edge Structure
                        .BaseStream.Seek(EdgOff, System.IO.SeekOrigin.Begin)
                        ' The edge record width comes from EdgLen: 2 means two bytes, 4 means two
                        ' Int16 values. The ids are stored as read, without the 1-based shift that
                        ' faces get.
                        For AddEdg As Integer = 1 To EdgNum
                            Select Case EdgLen
                                Case 2
                                    PntR1 = .ReadByte
                                    PntR2 = .ReadByte
                                Case 4
                                    PntR1 = .ReadInt16
                                    PntR2 = .ReadInt16
                            End Select
                            Dim TmpEdg As New TinSupport.TinEdge
                            TmpEdg.Id1 = PntR1
                            TmpEdg.Id2 = PntR2
                            _EdgLst.Add(TmpEdg)
                        Next
                        'Read Vertex Short Structure (Contours)
                        .BaseStream.Seek(BasOff, System.IO.SeekOrigin.Begin)
                        ' The base block is read only to advance the stream; its values are not
                        ' stored.
                        For AddBas As Integer = 1 To BasNum
                            Select Case BasLen
                                Case 16
                                    Nor = BasNor + .ReadDouble
                                    Eas = BasEas + .ReadDouble
                                Case 18
                                    Nor = BasNor + .ReadDouble
                                    Eas = BasEas + .ReadDouble
                                    PntR1 = .ReadInt16
                            End Select
                        Next
                    End If
                    .Close()
                    _DatTim = Now
                    _ValSur = True
                End With
            End Using
        ElseIf FilExt = ".XML" Then
            'Import a LandXML Surface
            With New System.Xml.XmlDocument
                ' Clearing XmlResolver stops Load from fetching external resources that the file
                ' references.
                .XmlResolver = Nothing
                .Load(FilNam)
                .Normalize()
                'Root Node
                Dim RooNod As System.Xml.XmlElement = .DocumentElement
                ' Only a root named LandXML is read. The lx prefix is bound to the root's own
                ' namespace, so the XPath queries match whatever schema version the file declares.
                If RooNod.Name = "LandXML" Then
                    'LandXML Name Scope
                    Dim NamSpc As New System.Xml.XmlNamespaceManager(.NameTable)
                    NamSpc.AddNamespace("lx", .DocumentElement.NamespaceURI)
                    Dim SurLst As System.Xml.XmlNodeList = RooNod.SelectNodes(".//lx:Surfaces", NamSpc)
                    ' Exactly one Surfaces element is required; zero or several leave the surface
                    ' invalid. Every Surface inside it is merged into the same lists.
                    If SurLst.Count = 1 Then
                        Dim PntIdx As New Dictionary(Of UInteger, UInteger)
                        For Each SurNod As System.Xml.XmlNode In SurLst
                            Dim DefLst As System.Xml.XmlNodeList = SurNod.SelectNodes(".//lx:Surface", NamSpc)
                            Dim PtcNod As System.Xml.XmlNode
                            Dim SurNod01 As System.Xml.XmlNode
                            Dim PntId As UInteger
                            Dim IdxLst As List(Of String)
                            Dim TriNod As TinSupport.TinTriangle
                            For Each DefNod As System.Xml.XmlNode In DefLst
                                PtcNod = DefNod.SelectSingleNode(".//lx:Pnts", NamSpc)
                                ' Each P element carries an id attribute and text holding
                                ' northing, easting and elevation. PntIdx maps that id to the list
                                ' position so faces can name points by file id; a duplicate id
                                ' makes Dictionary.Add throw.
                                For Each PntNod As System.Xml.XmlNode In PtcNod
                                    'Store Name
                                    PntId = PntNod.Attributes.GetNamedItem("id").Value
                                    Dim PntLin As String = PntNod.InnerText.Trim()
                                    Dim PntNum As List(Of String) = New List(Of String)(PntLin.Split(" "))
                                    'Northing comes first (y) then Easting (x)
                                    Dim TmpPnt As New Autodesk.AutoCAD.Geometry.Point3d(PntNum(1), PntNum(0), PntNum(2))
                                    PntIdx.Add(PntId, _PntLst.Count)
                                    UpdateExtents(TmpPnt)
                                    _PntLst.Add(TmpPnt)
                                Next
                                SurNod01 = DefNod.SelectSingleNode(".//lx:Faces", NamSpc)
                                For Each FacNod As System.Xml.XmlNode In SurNod01
                                    Dim FacLin As String = FacNod.InnerText.Trim()
                                    IdxLst = New List(Of String)(FacLin.Split(" "))
                                    TriNod = New TinSupport.TinTriangle
                                    ' Face text is three point ids looked up through PntIdx. An id
                                    ' with no matching P element throws KeyNotFoundException.
                                    TriNod.Id1 = PntIdx.Item(DotNetSupp.GenStrings.ToInteger(IdxLst(0)))
                                    TriNod.Id2 = PntIdx.Item(DotNetSupp.GenStrings.ToInteger(IdxLst(1)))
                                    TriNod.Id3 = PntIdx.Item(DotNetSupp.GenStrings.ToInteger(IdxLst(2)))
                                    _TriLst.Add(TriNod)
                                Next
                            Next
                        Next
                        _DatTim = Now
                        _ValSur = True
                    End If
                End If
            End With
        End If
        ' The caller's culture is restored before the result is echoed.
        System.Threading.Thread.CurrentThread.CurrentCulture = CurSys 'Return Culture
        ' Success reports the elapsed seconds. Anything else, including an unmatched extension,
        ' gets the generic error line.
        If _ValSur = True Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading TIN File ... " & Now.Subtract(StrTim).TotalSeconds.ToString("0.000 Seconds"), True)
            DotNetSupp.GenSystem.DoEvents()
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading TIN File ... Error Occurred!", True)
            DotNetSupp.GenSystem.DoEvents()
        End If
    End Sub
    ''' <summary>
    ''' Chooses a writer from the extension, case-insensitively, and overwrites any existing file.
    ''' It returns True when a writer ran and False for any other extension, and in both cases marks
    ''' the surface valid.
    ''' </summary>
    Public Function Export(ByVal FilNam As String, Optional ByVal FilOpt As Integer = 0) As Boolean
        Dim ExpFil As Boolean = False
        Dim CurSys As CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture 'Set Culture
        System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US") 'Set Culture to English US
        Dim FilExt As String = System.IO.Path.GetExtension(FilNam).ToUpper
        If FilExt = ".CSV" Then
            Using ComSet As New System.IO.StreamWriter(FilNam, False, System.Text.Encoding.Default)
                ' Writes one X,Y,Z line per point with '.' decimals, and no header or triangles.
                For Each CurPnt As Autodesk.AutoCAD.Geometry.Point3d In _PntLst
                    ComSet.WriteLine(String.Format("{0},{1},{2}", CurPnt.X, CurPnt.Y, CurPnt.Z))
                Next
                ComSet.Close()
                ExpFil = True
            End Using
        ElseIf FilExt = ".DXF" Then
            'Export DXF Face Structure
            Using FACSET As New System.IO.StreamWriter(FilNam, False, System.Text.Encoding.Default)
                ' Writes an empty HEADER section and then an ENTITIES section with one 3DFACE per
                ' triangle on layer 0. Group codes 10/20/30 through 13/23/33 give the four
                ' corners.
                FACSET.WriteLine("  0")
                FACSET.WriteLine("SECTION")
                FACSET.WriteLine("  2")
                FACSET.WriteLine("HEADER")
                FACSET.WriteLine("  0")
                FACSET.WriteLine("ENDSEC")
                FACSET.WriteLine("  0")
                FACSET.WriteLine("SECTION")
                FACSET.WriteLine("  2")
                FACSET.WriteLine("ENTITIES")
                For Each TinTyp As TinSupport.TinTriangle In _TriLst
                    FACSET.WriteLine("  0")
                    FACSET.WriteLine("3DFACE")
                    FACSET.WriteLine("  8")
                    FACSET.WriteLine("0")
                    FACSET.WriteLine(" 10")
                    FACSET.WriteLine(_PntLst(TinTyp.Id1).X.ToString)
                    FACSET.WriteLine(" 20")
                    FACSET.WriteLine(_PntLst(TinTyp.Id1).Y.ToString)
                    FACSET.WriteLine(" 30")
                    FACSET.WriteLine(_PntLst(TinTyp.Id1).Z.ToString)
                    FACSET.WriteLine(" 11")
                    'Point Two
                    FACSET.WriteLine(_PntLst(TinTyp.Id2).X.ToString)
                    FACSET.WriteLine(" 21")
                    FACSET.WriteLine(_PntLst(TinTyp.Id2).Y.ToString)
                    FACSET.WriteLine(" 31")
                    FACSET.WriteLine(_PntLst(TinTyp.Id2).Z.ToString)
                    FACSET.WriteLine(" 12")
                    FACSET.WriteLine(_PntLst(TinTyp.Id3).X.ToString)
                    FACSET.WriteLine(" 22")
                    FACSET.WriteLine(_PntLst(TinTyp.Id3).Y.ToString)
                    FACSET.WriteLine(" 32")
                    FACSET.WriteLine(_PntLst(TinTyp.Id3).Z.ToString)
                    'Point Four
                    FACSET.WriteLine(" 13")
                    ' The fourth corner repeats the third, the DXF convention for a three-sided
                    ' face.
                    FACSET.WriteLine(_PntLst(TinTyp.Id3).X.ToString)
                    FACSET.WriteLine(" 23")
                    FACSET.WriteLine(_PntLst(TinTyp.Id3).Y.ToString)
                    FACSET.WriteLine(" 33")
                    FACSET.WriteLine(_PntLst(TinTyp.Id3).Z.ToString)
                Next
                FACSET.WriteLine("  0")
                FACSET.WriteLine("ENDSEC")
                FACSET.WriteLine("  0")
                FACSET.WriteLine("EOF")
                FACSET.Close()
                ExpFil = True
            End Using
        ElseIf FilExt = ".ITF" Then
            'MapWorks Smart Interchange Triangulated Irregular Network
            Using ExpItf As New System.IO.BinaryWriter(System.IO.File.Open(FilNam, System.IO.FileMode.Create), System.Text.Encoding.ASCII)
                DotNetSupp.GenBinary.WriteString(ExpItf, "tin02", 5, False)
                DotNetSupp.GenBinary.WriteInt32(ExpItf, _PntLst.Count, 1) 'Number Of Nodes
                DotNetSupp.GenBinary.WriteInt32(ExpItf, _TriLst.Count, 1) 'Number Of Triangles
                ' A 5-character tag plus four Int32 values make 21 bytes before the project
                ' string, so this offset points just past it; a six-character code gives 27.
                ' Import seeks here to read the extents block that follows.
                DotNetSupp.GenBinary.WriteInt32(ExpItf, 21 + _PrjCod.Length, 1) 'Position Where Points Start
                DotNetSupp.GenBinary.WriteInt32(ExpItf, _PrjCod.Length, 1) 'Length Of Prj String
                DotNetSupp.GenBinary.WriteString(ExpItf, _PrjCod, 0, False)
                ' The order min easting, max northing, max easting, min northing, followed by
                ' Single elevations, matches what Import reads for TIN02.
                DotNetSupp.GenBinary.WriteDouble(ExpItf, _MinEas, 1)
                DotNetSupp.GenBinary.WriteDouble(ExpItf, _MaxNor, 1)
                DotNetSupp.GenBinary.WriteDouble(ExpItf, _MaxEas, 1)
                DotNetSupp.GenBinary.WriteDouble(ExpItf, _MinNor, 1)
                DotNetSupp.GenBinary.WriteSingle(ExpItf, _MinElv, 1)
                DotNetSupp.GenBinary.WriteSingle(ExpItf, _MaxElv, 1)
                'Write Node Structure
                For Each TinNod As Autodesk.AutoCAD.Geometry.Point3d In _PntLst
                    ' Each point takes 20 bytes: X and Y as Doubles, with Z narrowed to a Single.
                    DotNetSupp.GenBinary.WriteDouble(ExpItf, TinNod.X, 1)
                    DotNetSupp.GenBinary.WriteDouble(ExpItf, TinNod.Y, 1)
                    DotNetSupp.GenBinary.WriteSingle(ExpItf, TinNod.Z, 1)
                Next
                'Write Triangle Structure
                For Each TinTri As TinSupport.TinTriangle In _TriLst
                    DotNetSupp.GenBinary.WriteInt32(ExpItf, TinTri.Id1, 1)
                    DotNetSupp.GenBinary.WriteInt32(ExpItf, TinTri.Id2, 1)
                    DotNetSupp.GenBinary.WriteInt32(ExpItf, TinTri.Id3, 1)
                Next
                ExpItf.Close()
            End Using
            ExpFil = True
        ElseIf FilExt = ".MST" Then
            'MapWorks Surface Tin
            'New Multi-threaded TIN Structure
            Using ExpMst As New System.IO.BinaryWriter(System.IO.File.Open(FilNam, System.IO.FileMode.Create), System.Text.Encoding.ASCII)
                ' Mirrors the MST02 reader field for field. The description length is written as
                ' an Int16 character count, which equals the byte count only for ASCII text.
                ExpMst.Write(System.Text.Encoding.ASCII.GetBytes("MST02"))
                ExpMst.Write(DotNetSupp.GenConvert.CInt16(_DesStr.Length))
                ExpMst.Write(System.Text.Encoding.ASCII.GetBytes(_DesStr)) 'Description
                ' The 14-character timestamp is the text Import turns back into the date.
                ExpMst.Write(System.Text.Encoding.ASCII.GetBytes(_DatTim.ToString("yyyyMMddHHmmss")))
                ExpMst.Write(_MinEas)
                ExpMst.Write(_MinNor)
                ExpMst.Write(_MinElv)
                ExpMst.Write(_MaxEas)
                ExpMst.Write(_MaxNor)
                ExpMst.Write(_MaxElv)
                ExpMst.Write(DotNetSupp.GenConvert.CInt32(_PntLst.Count))
                For Each NodPnt As Autodesk.AutoCAD.Geometry.Point3d In _PntLst
                    ExpMst.Write(NodPnt.X)
                    ExpMst.Write(NodPnt.Y)
                    ExpMst.Write(NodPnt.Z)
                Next
                ExpMst.Write(DotNetSupp.GenConvert.CInt32(_TriLst.Count))
                For Each NodTri As TinSupport.TinTriangle In _TriLst
                    ExpMst.Write(NodTri.Id1)
                    ExpMst.Write(NodTri.Id2)
                    ExpMst.Write(NodTri.Id3)
                Next
                ExpMst.Close()
            End Using
            ExpFil = True
        ElseIf FilExt = ".NET" Then
            Using ComSet As New System.IO.StreamWriter(FilNam, False, System.Text.Encoding.Default)
                ' Nodes and edges are numbered from 1, matching the -1 the reader applies.
                ComSet.WriteLine("NODES")
                For NodCnt As Integer = 0 To _PntLst.Count - 1
                    ComSet.WriteLine(String.Format("{0} {1} {2} {3}", NodCnt + 1, _PntLst(NodCnt).X, _PntLst(NodCnt).Y, _PntLst(NodCnt).Z))
                Next
                ComSet.WriteLine("EDGES")
                For EdgCnt As Integer = 0 To _EdgLst.Count - 1
                    ComSet.WriteLine(String.Format("{0} {1} {2} {3}", _
                                                         EdgCnt + 1, _
                                                         _EdgLst(EdgCnt).Id1 + 1, _
                                                         _EdgLst(EdgCnt).Id2 + 1, _
                                                         _EdgLst(EdgCnt).Int.ToByte))
                Next
                'Triangle Find
                ComSet.WriteLine("TRIANGLES")
                Dim Nod1 As Integer
                Dim Nod2 As Integer
                Dim Nod3 As Integer
                Dim End1 As Integer
                Dim End2 As Integer
                Dim End3 As Integer
                Dim Ln12 As Integer
                Dim Ln23 As Integer
                Dim Ln31 As Integer
                ' For each triangle, the three sides are ordered smaller id first and every edge
                ' is scanned for an exact match. An edge stored with its larger id first is not
                ' found, and an unmatched side is written as edge 1 because its counter starts at
                ' 0. The cost is triangles × edges.
                For LopCnt As Integer = 0 To _TriLst.Count - 1
                    Ln12 = 0
                    Ln23 = 0
                    Ln31 = 0
                    Nod1 = _TriLst(LopCnt).Id1
                    End1 = _TriLst(LopCnt).Id2
                    If Nod1 > End1 Then DotNetSupp.GenSystem.SwapWith(Nod1, End1)
                    Nod2 = _TriLst(LopCnt).Id2
                    End2 = _TriLst(LopCnt).Id3
                    If Nod2 > End2 Then DotNetSupp.GenSystem.SwapWith(Nod2, End2)
                    Nod3 = _TriLst(LopCnt).Id3
                    End3 = _TriLst(LopCnt).Id1
                    If Nod3 > End3 Then DotNetSupp.GenSystem.SwapWith(Nod3, End3)
                    For EdgPnt As Integer = 0 To _EdgLst.Count - 1
                        If _EdgLst(EdgPnt).Id1 = Nod1 Then If _EdgLst(EdgPnt).Id2 = End1 Then Ln12 = EdgPnt
                        If _EdgLst(EdgPnt).Id1 = Nod2 Then If _EdgLst(EdgPnt).Id2 = End2 Then Ln23 = EdgPnt
                        If _EdgLst(EdgPnt).Id1 = Nod3 Then If _EdgLst(EdgPnt).Id2 = End3 Then Ln31 = EdgPnt
                    Next
                    ComSet.WriteLine(String.Format("{0} {1} {2} {3}", LopCnt + 1, Ln12 + 1, Ln23 + 1, Ln31 + 1))
                Next
                ComSet.Close()
            End Using
            ExpFil = True
        ElseIf FilExt = ".TN3" Then
            Using CurTin As New System.IO.StreamWriter(FilNam, False, System.Text.Encoding.Default)
                ' This is the header line the TN3 reader tests for. Each following line holds one
                ' triangle as northing, easting and elevation per vertex with foot marks, the form
                ' the reader splits apart.
                CurTin.WriteLine("TIN triangles")
                'N 402.402 E 205.607 Z 3860.764    N 404.473 E 573.555 Z 3848.704    N 306.400 E 301.587 Z 3876.212 
                Dim FilTmp As String = " N {0}',E {1}',Z {2}'    N {3}',E {4}',Z {5}'    N {6}',E {7}',Z {8}'    "
                Dim OneNod As Autodesk.AutoCAD.Geometry.Point3d
                Dim TwoNod As Autodesk.AutoCAD.Geometry.Point3d
                Dim ThrNod As Autodesk.AutoCAD.Geometry.Point3d
                For TinTri As UInteger = 0 To _TriLst.Count - 1
                    OneNod = _PntLst(_TriLst(TinTri).Id1)
                    TwoNod = _PntLst(_TriLst(TinTri).Id2)
                    ThrNod = _PntLst(_TriLst(TinTri).Id3)
                    ' Y fills the N slot and X the E slot, the reverse of Point3d order.
                    CurTin.WriteLine(String.Format(FilTmp, OneNod.Y, OneNod.X, OneNod.Z, TwoNod.Y, TwoNod.X, TwoNod.Z, ThrNod.Y, ThrNod.X, ThrNod.Z))
                Next
                CurTin.Close()
                ExpFil = True
            End Using
        ElseIf FilExt = ".TTM" Then
            'TerraSurveyor Export
            Dim BasCen As Autodesk.AutoCAD.Geometry.Point3d = SupExtExtents3d.Center(Extents)
            ' The base point is the centre of Extents, and all plan coordinates below are written
            ' as offsets from it. TinGetNeighbors gives one neighbour entry per triangle, consumed
            ' in _TriLst order.
            Dim TinNei As List(Of ComSurFileIO.TinNeighbor) = ComSurFileIO.TinGetNeighbors(_TriLst.ToArray)
            ' Padded with spaces and cut to exactly 20 characters, the width of the reader's date
            ' field; the description is likewise cut to exactly 32.
            Dim TinNam As String = ("TNL TIN DTM FILE" & StrDup(20, " ")).Substring(0, 20)
            If DotNetSupp.GenStrings.IsInvalid(_DesStr) Then _DesStr = System.IO.Path.GetFileNameWithoutExtension(FilNam)
            Dim DesStr As String = (_DesStr & StrDup(32, " ")).Substring(0, 32)
            'Point Out The Structure Offsets
            Dim TriOff As Integer, EdgOff As Integer, PntOff As Integer
            ' Vertices start at 152 at 24 bytes each, faces take 12 bytes each and edges 4 bytes
            ' each. For example, 100 points, 50 triangles and 20 edges put faces at 2552, edges at
            ' 3152 and the base record at 3232. So PntOff marks where faces begin, TriOff edges,
            ' and EdgOff the base record.
            PntOff = 152 + (24 * _PntLst.Count)
            TriOff = PntOff + (12 * _TriLst.Count)
            EdgOff = TriOff + (4 * _EdgLst.Count)
            Using ExpItf As New System.IO.BinaryWriter(System.IO.File.Open(FilNam, System.IO.FileMode.Create), System.Text.Encoding.ASCII)
                DotNetSupp.GenBinary.WriteByte(ExpItf, 1, 1) 'Version Major ;Default Is 1
                DotNetSupp.GenBinary.WriteByte(ExpItf, 0, 1) 'Version Minor ;Default Is 0
                DotNetSupp.GenBinary.WriteString(ExpItf, TinNam, 0, False) '20 'File Header
                DotNetSupp.GenBinary.WriteString(ExpItf, DesStr, 0, False) '32 'Description String
                DotNetSupp.GenBinary.WriteByte(ExpItf, 1, 1) 'Tin Signature 1 = First, 0 = Second?
                DotNetSupp.GenBinary.WriteByte(ExpItf, 1, 1) 'Units For Base North/East Values
                DotNetSupp.GenBinary.WriteByte(ExpItf, 1, 1) 'Units For Area 
                DotNetSupp.GenBinary.WriteDouble(ExpItf, BasCen.Y, 1)
                DotNetSupp.GenBinary.WriteDouble(ExpItf, BasCen.X, 1)
                DotNetSupp.GenBinary.WriteDouble(ExpItf, _MinNor, 1)
                DotNetSupp.GenBinary.WriteDouble(ExpItf, _MinEas, 1)
                DotNetSupp.GenBinary.WriteDouble(ExpItf, _MaxNor, 1)
                DotNetSupp.GenBinary.WriteDouble(ExpItf, _MaxEas, 1)
                ' The reader takes these four bytes as coordinate width, elevation width, face id
                ' width and a fourth size. The values 8 and 8 select Doubles, and 2 selects Int16
                ' face ids.
                DotNetSupp.GenBinary.WriteByte(ExpItf, 8, 1) 'Vertex Size, (Double = 8, Single = 4)
                DotNetSupp.GenBinary.WriteByte(ExpItf, 8, 1) 'Bass Vertex Size
                DotNetSupp.GenBinary.WriteByte(ExpItf, 2, 1) 'Face Vertex ID Size
                DotNetSupp.GenBinary.WriteByte(ExpItf, 2, 1) 'Edge Vertex ID Size
                'Offset And Quantity For Various Structures
                DotNetSupp.GenBinary.WriteInt32(ExpItf, 152, 1) 'Position, Bytes
                ' Each block is written as offset, count and record length, in the order the
                ' reader expects: vertices at 152, faces at PntOff, edges at TriOff, and one
                ' 18-byte base record at EdgOff.
                DotNetSupp.GenBinary.WriteInt32(ExpItf, _PntLst.Count, 1)
                DotNetSupp.GenBinary.WriteInt16(ExpItf, 24, 1) 'Bytes	Per Vertex
                DotNetSupp.GenBinary.WriteInt32(ExpItf, PntOff, 1) 'Position Bytes; Bass Vertex Array
                DotNetSupp.GenBinary.WriteInt32(ExpItf, _TriLst.Count, 1)
                DotNetSupp.GenBinary.WriteInt16(ExpItf, 12, 1) 'Bytes	Per Face 
                DotNetSupp.GenBinary.WriteInt32(ExpItf, TriOff, 1) 'Position Bytes; Face Array
                DotNetSupp.GenBinary.WriteInt32(ExpItf, _EdgLst.Count, 1)
                DotNetSupp.GenBinary.WriteInt16(ExpItf, 4, 1) 'Bytes	Per Edge
                DotNetSupp.GenBinary.WriteInt32(ExpItf, EdgOff, 1) 'Position Bytes; Edge Array
                DotNetSupp.GenBinary.WriteInt32(ExpItf, 1, 1)
                DotNetSupp.GenBinary.WriteInt16(ExpItf, 18, 1) 'Unknown	Bytes	Unknown
                'File Now Offset To 152, Time To Back Fill Structures
                Dim FilCur As Integer = 152 - ExpItf.BaseStream.Position
                DotNetSupp.GenBinary.WriteString(ExpItf, StrDup(FilCur, Chr(0)), 0, False)
                'Write Vertex Node Array (24 Bytes Per Node
                For Each VtxNod As Autodesk.AutoCAD.Geometry.Point3d In _PntLst
                    ' Northing offset, easting offset, then absolute elevation: 24 bytes per
                    ' vertex, as the reader expects.
                    DotNetSupp.GenBinary.WriteDouble(ExpItf, VtxNod.Y - BasCen.Y, 1)
                    DotNetSupp.GenBinary.WriteDouble(ExpItf, VtxNod.X - BasCen.X, 1)
                    DotNetSupp.GenBinary.WriteDouble(ExpItf, VtxNod.Z, 1)
                Next
                'Write Triangle (Vertex And Neigbor Arrays) Near As I Can Tell 01/02 Of Nearest Triangle Is The Solid Base
                Dim NumIte As Integer = 0
                For Each VtxTri As TinSupport.TinTriangle In _TriLst
                    ' Face ids are written 1-based as Int16, followed by the three neighbour
                    ' values for the same triangle.
                    DotNetSupp.GenBinary.WriteInt16(ExpItf, VtxTri.Id1 + 1, 1)
                    DotNetSupp.GenBinary.WriteInt16(ExpItf, VtxTri.Id2 + 1, 1)
                    DotNetSupp.GenBinary.WriteInt16(ExpItf, VtxTri.Id3 + 1, 1)
                    DotNetSupp.GenBinary.WriteInt16(ExpItf, TinNei(NumIte).Id1, 1)
                    DotNetSupp.GenBinary.WriteInt16(ExpItf, TinNei(NumIte).Id2, 1)
                    DotNetSupp.GenBinary.WriteInt16(ExpItf, TinNei(NumIte).Id3, 1)
                    NumIte = NumIte + 1
                Next
                For Each EdgTyp As TinSupport.TinEdge In _EdgLst
                    ' Edge ids are written 1-based as Int16, 4 bytes per edge, matching the record
                    ' length declared above.
                    DotNetSupp.GenBinary.WriteInt16(ExpItf, EdgTyp.Id1 + 1, 1)
                    DotNetSupp.GenBinary.WriteInt16(ExpItf, EdgTyp.Id2 + 1, 1)
                Next
                'Write Vertex 01
                Dim OneFac As TinSupport.TinTriangle = _TriLst(0)
                ' The closing 18-byte base record is built from the first triangle. An empty
                ' triangle list therefore throws ArgumentOutOfRangeException here, after the
                ' earlier blocks are already written.
                Dim OnePnt As Autodesk.AutoCAD.Geometry.Point3d = _PntLst(_TriLst(0).Id1)
                Dim TwoPnt As Autodesk.AutoCAD.Geometry.Point3d = _PntLst(_TriLst(0).Id2)
                Dim ThrPnt As Autodesk.AutoCAD.Geometry.Point3d = _PntLst(_TriLst(0).Id3)
                Dim FirTri As New Triangle(OnePnt, TwoPnt, ThrPnt, 0)
                ' The point comes from indexing the Triangle built on the first face with -1. It
                ' is written as northing and easting offsets from the base, followed by an Int16
                ' value of 1.
                Dim BadPnt As Autodesk.AutoCAD.Geometry.Point3d = FirTri(-1)
                DotNetSupp.GenBinary.WriteDouble(ExpItf, BadPnt.Y - BasCen.Y, 1)
                DotNetSupp.GenBinary.WriteDouble(ExpItf, BadPnt.X - BasCen.X, 1)
                DotNetSupp.GenBinary.WriteInt16(ExpItf, 1, 1) 'This Is The Base Number For Some Reason
                ExpItf.Close()
            End Using
            ExpFil = True
        ElseIf FilExt = ".TS" Then
            Using ExpTsf As New System.IO.StreamWriter(FilNam, False, System.Text.Encoding.Default)
                ' Vertices are numbered from 1 and triangles refer to those numbers, the form the
                ' TS reader maps through its dictionary.
                ExpTsf.WriteLine("GOCAD TSurf 1")
                ExpTsf.WriteLine("HEADER {")
                ExpTsf.WriteLine("name:" & System.IO.Path.GetFileNameWithoutExtension(FilNam))
                ExpTsf.WriteLine("}")
                ExpTsf.WriteLine("TFACE")
                For NumPnt As Long = 0 To _PntLst.Count - 1
                    ExpTsf.WriteLine(String.Format("VRTX {0} {1} {2} {3}", NumPnt + 1, _PntLst(NumPnt).X, _PntLst(NumPnt).Y, _PntLst(NumPnt).Z))
                Next
                For NumPnt As Long = 0 To _TriLst.Count - 1
                    ExpTsf.WriteLine(String.Format("TRGL {0} {1} {2}", _TriLst(NumPnt).Id1 + 1, _TriLst(NumPnt).Id2 + 1, _TriLst(NumPnt).Id3 + 1))
                Next
                ExpTsf.WriteLine("END")
                ExpTsf.Close()
                ExpFil = True
            End Using
        ElseIf FilExt = ".XML" Then
            'Export a very basic land XML surface
            Using ExpXml As New System.IO.StreamWriter(FilNam, False, System.Text.Encoding.Default)
                ExpXml.WriteLine("<?xml version='1.0'?>")
                ExpXml.WriteLine("<LandXML xmlns='http://www.landxml.org/schema/LandXML-1.2' " & _
                                       "xmlns:xsi='http://www.w3.org/2001/XMLSchema-instance' xsi:schemaLocation=" & _
                                       "'http://www.landxml.org/schema/LandXML-1.2 http://www.landxml.org/schema/LandXML-1.2/LandXML-1.2.xsd' " & _
                                       "date='2020-06-29' time='18:14:22' version='1.2' language='English' readOnly='false'>")
                'Only Handles English For Now
                'Unit Specific
                ExpXml.WriteLine("  <Project name='" & System.Security.SecurityElement.Escape(System.IO.Path.GetFileNameWithoutExtension(FilNam)) & "'/>")
                ' The units block is written only when Units is positive: 2 writes the imperial
                ' element, 6 the metric one, and any other positive value leaves an empty Units
                ' element.
                If _InsUni > 0 Then
                    ExpXml.WriteLine("  <Units>")
                    Select Case _InsUni
                        Case 2 'Feet
                            ExpXml.WriteLine(StrDup(4, " ") & "<Imperial linearUnit='foot' areaUnit='squareFoot' volumeUnit='cubicYard' " & _
                                                 "angularUnit='decimal degrees' directionUnit='decimal degrees' temperatureUnit='fahrenheit' pressureUnit='inHG'/>")
                        Case 6 'Meters
                            ExpXml.WriteLine(StrDup(4, " ") & "<Metric linearUnit='meter' areaUnit='squareMeter' volumeUnit='cubicMeter' " & _
                                                 "angularUnit='decimal degrees' directionUnit='decimal degrees' temperatureUnit='fahrenheit' pressureUnit='inHG'/>")
                    End Select
                    ExpXml.WriteLine("  </Units>")
                End If
                ExpXml.WriteLine("  <Application name='MapWorks' version='" & My.Application.Info.Version.ToString & "' manufacturer='AlreMex LLC'" & _
                                       " manufacturerURL='www.alremex.com'/>")
                ExpXml.WriteLine("  <Surfaces>")
                ExpXml.WriteLine("    <Surface name=" & System.Security.SecurityElement.Escape(System.IO.Path.GetFileNameWithoutExtension(FilNam)).InQuotes("""") & " desc=" & _
                                     System.Security.SecurityElement.Escape(_DesStr).InQuotes("""") & ">")
                ExpXml.WriteLine("      <Definition surfType=" & "TIN".InQuotes("""") & ">")
                ExpXml.WriteLine("        <Pnts>")
                ' Each P uses its zero-based list position as its id and holds Y, X, Z text,
                ' northing first as the reader expects. Faces reuse those same ids directly.
                For AddNod As Long = 0 To _PntLst.Count - 1
                    ExpXml.WriteLine(String.Format("          <P id='{0}'>{1} {2} {3}</P>".Replace("'", """"), _
                                         AddNod, _PntLst(AddNod).Y, _PntLst(AddNod).X, _PntLst(AddNod).Z))
                Next
                ExpXml.WriteLine("        </Pnts>")
                ExpXml.WriteLine("        <Faces>")
                For AddTri As Long = 0 To _TriLst.Count - 1
                    ExpXml.WriteLine(String.Format("          <F>{0} {1} {2}</F>", _TriLst(AddTri).Id1, _TriLst(AddTri).Id2, _TriLst(AddTri).Id3))
                Next
                ExpXml.WriteLine("        </Faces>")
                ExpXml.WriteLine("      </Definition>")
                ExpXml.WriteLine("    </Surface>")
                ExpXml.WriteLine("  </Surfaces>")
                ExpXml.WriteLine("</LandXML>")
                ExpXml.Close()
            End Using
            ExpFil = True
        End If
        System.Threading.Thread.CurrentThread.CurrentCulture = CurSys 'Return Culture
        _ValSur = True
        Return ExpFil
    End Function
    ''' <summary>
    ''' Copies the old-layout header's description, project code, date and six extents into the
    ''' fields. The record counts in the header are left for the caller to use.
    ''' </summary>
    Private Sub SetVarsFromHeader(ByVal UseHed As TinSupport.OldHeader)
        _DesStr = UseHed.DesStr
        _PrjCod = UseHed.PrjCod.ToString
        _DatTim = UseHed.DatTim
        _MinEas = UseHed.EasMin
        _MinNor = UseHed.NorMin
        _MinElv = UseHed.ElvMin
        _MaxEas = UseHed.EasMax
        _MaxNor = UseHed.NorMax
        _MaxElv = UseHed.ElvMax
    End Sub
    ''' <summary>
    ''' Returns the smaller of the declared count and the number of whole RecSiz-byte records left
    ''' in the stream, never below zero. For example, Count = 1,000,000 with 900 bytes left and
    ''' RecSiz 20 gives 45, and a negative count gives 0. This only sizes the starting capacity; the
    ''' read loops still run Count times.
    ''' </summary>
    Private Shared Function CapacityFor(ByVal Count As Integer, ByVal Source As System.IO.Stream, ByVal RecSiz As Integer) As Integer
        Dim Avail As Long = (Source.Length - Source.Position) \ RecSiz
        Return CInt(Math.Max(0L, Math.Min(CLng(Count), Avail)))
    End Function
    ''' <summary>
    ''' Widens the six extent fields to include the point, with X as easting, Y as northing and Z as
    ''' elevation. Starting from the sentinels, the first point sets both min and max to itself.
    ''' </summary>
    Private Sub UpdateExtents(ByVal AddPnt As Autodesk.AutoCAD.Geometry.Point3d)
        _MinNor = Math.Min(_MinNor, AddPnt.Y)
        _MaxNor = Math.Max(_MaxNor, AddPnt.Y)
        _MinEas = Math.Min(_MinEas, AddPnt.X)
        _MaxEas = Math.Max(_MaxEas, AddPnt.X)
        _MinElv = Math.Min(_MinElv, AddPnt.Z)
        _MaxElv = Math.Max(_MaxElv, AddPnt.Z)
    End Sub
End Class
