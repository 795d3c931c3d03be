' Holds a point cloud as an in-memory list of CloudSupport.CloudPoint records and moves it between
' many file formats and filtering passes. Import picks a reader by file extension and appends
' records, while Export first compacts away inactive records and then writes the rest in the
' format its extension selects. The Apply* passes never remove points: they either change record
' values or set a record's state to Inactive, and only Compact actually deletes records. Running
' min/max fields are shared by UpdateExtents, HeaderPass, the binary readers and the writers, and
' together they track the bounds. Setting Limits before Import lets HeaderPass skip LAS, LAZ and
' MPB files whose header box lies outside the limit box.
Imports System.Drawing
Imports System.IO
Imports System.Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports laszip

''' <summary>
''' Disposal clears the record list and drops it, and every member that touches _DatLst then throws
''' NullReferenceException, so an instance is not used after Dispose.
''' </summary>
Public Class CloudFile : Implements IDisposable

    ''#Region "CloudFile Attributes"

    ''CloudFile Properties

    Public Property ClassLimits() As List(Of Byte)
        Get
            ' Class codes accepted by the LAS and LAZ readers: a point whose classification is not
            ' in this list is dropped during Import, so the list must be assigned before either
            ' format is read.
            Return _ClsLim
        End Get
        Set(ByVal SetLst As List(Of Byte))
            _ClsLim = SetLst
        End Set
    End Property

    ''' <summary>
    ''' Colour stamped onto records built by AddList(Point3d) and both AddPoint overloads; only its
    ''' R, G and B bytes are copied, and alpha is ignored.
    ''' </summary>
    Public Property Color() As Color
        Get
            Return _CurCol
        End Get
        Set(ByVal SetCol As Color)
            _CurCol = SetCol
        End Set
    End Property

    Public ReadOnly Property Count() As UInteger
        Get
            ' Counts active and inactive records alike until Compact removes the inactive ones.
            Return _DatLst.Count
        End Get
    End Property

    Public ReadOnly Property Extents() As Extents3d
        Get
            ' Built from the running min/max fields, which come either from UpdateExtents or
            ' straight from a LAS, LAZ, MPB or PCG header; with no points added and no header read
            ' they still hold their Double.MaxValue and Double.MinValue seeds.
            Dim ChkMin As New Point3d(_MinEas, _MinNor, _MinElv)
            Dim ChkMax As New Point3d(_MaxEas, _MaxNor, _MaxElv)
            Dim EntExt As New Extents3d(ChkMin, ChkMax)
            Return EntExt
        End Get
    End Property

    Default Public ReadOnly Property HasClass(ByVal ClsInd As Object) As Boolean
        Get
            ' Default property: CloudFile(n) reads entry n of _ClsArr and is True only when that
            ' byte is exactly 1; any other value counts as absent.
            Return _ClsArr(CInt(ClsInd)) = 1
        End Get
    End Property

    Public ReadOnly Property HasClassifications() As Boolean
        Get
            ' Export uses this flag to choose between the three-column and four-column CSV
            ' layouts.
            Return _HasCls
        End Get
    End Property

    Public ReadOnly Property HasColor() As Boolean
        Get
            ' Only ApplyColorByClass sets this True; Export reads it to decide whether CL3 and PCD
            ' output carry RGB.
            Return _HasCol
        End Get
    End Property

    Public ReadOnly Property HasIntensity() As Boolean
        Get
            Return _HasInt
        End Get
    End Property

    Public ReadOnly Property HeaderCount() As UInteger
        Get
            ' Filled when Import runs with HdrOnl True for CL3, LAS, LAZ or MPB, and by every PTS
            ' import; otherwise it keeps its earlier value.
            Return _HdrCnt
        End Get
    End Property

    Public ReadOnly Property IsValid() As Boolean
        Get
            ' Import sets this; a format whose signature check fails leaves it False, and an
            ' extension that no Case matches leaves it unchanged.
            Return _ValFil
        End Get
    End Property

    Public Property Limits() As Extents3d
        Get
            Return _LimExt
        End Get
        Set(ByVal SetExt As Extents3d)
            ' Assigning limits also switches filtering on: UpdateExtents then widens the bounds
            ' only for points inside them, and HeaderPass rejects files whose header box misses
            ' them. Nothing in this class sets _LimAct back to False.
            _LimExt = SetExt
            _LimAct = True
        End Set
    End Property

    Public ReadOnly Property Points(Optional ByVal StaCod As Byte = 1) As List(Of Point3d)
        Get
            ' Builds a fresh list of Point3d for records whose state equals StaCod (default 1);
            ' editing the returned points does not alter the stored records.
            Dim PntLst As New List(Of Point3d)
            For Each CldRec As CloudSupport.CloudPoint In _DatLst
                If CldRec.S = StaCod Then
                    PntLst.Add(New Point3d(CldRec.X, CldRec.Y, CldRec.Z))
                End If
            Next
            Return PntLst
        End Get
    End Property

    Public Property ProjectCode() As String
        Get
            Return _PrjCod
        End Get
        Set(ByVal SetCod As String)
            _PrjCod = SetCod
        End Set
    End Property

    Public Property Record(ByVal RecInd As UInteger) As CloudSupport.CloudPoint
        Get
            ' Indexes the live list directly: an index at or past Count throws
            ' ArgumentOutOfRangeException, and setting a record leaves the extents untouched.
            Return _DatLst.Item(RecInd)
        End Get
        Set(ByVal SetPnt As CloudSupport.CloudPoint)
            _DatLst.Item(RecInd) = SetPnt
        End Set
    End Property

    Public Property Records() As List(Of CloudSupport.CloudPoint)
        Get
            ' Returns the internal list itself, so changes made through it bypass UpdateExtents;
            ' the setter likewise swaps in a new list without recomputing the bounds.
            Return _DatLst
        End Get
        Set(ByVal SetLst As List(Of CloudSupport.CloudPoint))
            _DatLst = SetLst
        End Set
    End Property

    ''CloudFile Declarations

    Private _DatLst As New List(Of CloudSupport.CloudPoint)
    Private _HdrCnt As UInteger
    Private _ValFil As Boolean
    Private _PrjCod As String
    Private _HasCls As Boolean
    Private _HasInt As Boolean
    Private _HasCol As Boolean
    Private _LimExt As Extents3d
    Private _LimAct As Boolean
    ''' <summary>
    ''' Minima start at Double.MaxValue and maxima at Double.MinValue, so the first point passed to
    ''' UpdateExtents replaces both; e.g. X = 12.5 makes _MinEas and _MaxEas both 12.5.
    ''' </summary>
    Private _MinEas As Double = Double.MaxValue
    Private _MinNor As Double = Double.MaxValue
    Private _MinElv As Double = Double.MaxValue
    Private _MaxEas As Double = Double.MinValue
    Private _MaxNor As Double = Double.MinValue
    Private _MaxElv As Double = Double.MinValue
    Private _ClsArr() As Byte
    Private _ClsLim As List(Of Byte)
    Private _CurCol As Color

    ''' <summary>
    ''' Guards Dispose(Boolean) so the list is cleared at most once.
    ''' </summary>
    Private _Disposed As Boolean
    ''#End Region

    ''#Region "CloudFile Methods"

    ''CloudFile Subroutines

    Public Sub Add(ByVal AddRec As CloudSupport.CloudPoint)
        ' Extents grow before the record is stored; with Limits active, a point outside them is
        ' still stored but leaves the bounds unchanged.
        UpdateExtents(AddRec)
        _DatLst.Add(AddRec)
    End Sub

    Public Sub AddList(ByVal AddLst As List(Of CloudSupport.CloudPoint))
        ' The whole batch is appended in one AddRange, then each record passes through
        ' UpdateExtents, so the list and the bounds agree once the loop ends.
        _DatLst.AddRange(AddLst.ToArray)
        For Each AddRec As CloudSupport.CloudPoint In AddLst
            UpdateExtents(AddRec)
        Next
    End Sub

    Public Sub AddList(ByVal PntLst As List(Of Point3d))
        For Each SctPnt As Point3d In PntLst
            ' Each Point3d becomes an Active record with class 0, no intensity assigned, and the
            ' current Color's RGB.
            Dim AddRec As New CloudSupport.CloudPoint
            AddRec.S = CloudSupport.PointState.Active
            AddRec.C = 0
            AddRec.X = SctPnt.X
            AddRec.Y = SctPnt.Y
            AddRec.Z = SctPnt.Z
            AddRec.R = _CurCol.R
            AddRec.G = _CurCol.G
            AddRec.B = _CurCol.B
            UpdateExtents(AddRec)
            _DatLst.Add(AddRec)
        Next
    End Sub

    Public Sub AddPoint(ByVal PntRec As Point3d)
        ' Unlike Add and both AddList overloads, this builds the record without calling
        ' UpdateExtents, so Extents and the bounds written by Export do not include this point.
        Dim AddRec As New CloudSupport.CloudPoint
        AddRec.S = CloudSupport.PointState.Active
        AddRec.C = 0
        AddRec.X = PntRec.X
        AddRec.Y = PntRec.Y
        AddRec.Z = PntRec.Z
        AddRec.R = _CurCol.R
        AddRec.G = _CurCol.G
        AddRec.B = _CurCol.B
        _DatLst.Add(AddRec)
    End Sub

    Public Sub AddPoint(ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
        ' Builds the same record as the Point3d overload from separate coordinates, and it is
        ' likewise stored without updating the bounds.
        Dim AddRec As New CloudSupport.CloudPoint
        AddRec.S = CloudSupport.PointState.Active
        AddRec.C = 0
        AddRec.X = X
        AddRec.Y = Y
        AddRec.Z = Z
        AddRec.R = _CurCol.R
        AddRec.G = _CurCol.G
        AddRec.B = _CurCol.B
        _DatLst.Add(AddRec)
    End Sub

    Public Sub ApplyAboveBelow(ByVal MinElv As Double, ByVal MaxElv As Double)
        ' Deactivates each active record whose Z GenDouble.Between does not place between MinElv
        ' and MaxElv; records that are already Inactive are left alone, and nothing is removed
        ' until Compact.
        For ScnInd As Integer = 0 To _DatLst.Count - 1
            Dim ChkRec As CloudSupport.CloudPoint = _DatLst.Item(ScnInd)
            If ChkRec.S = CloudSupport.PointState.Active Then
                If GenDouble.Between(ChkRec.Z, MinElv, MaxElv) = False Then
                    ChkRec.S = CloudSupport.PointState.Inactive
                    ' Writing the modified copy back through the indexer is what stores the new
                    ' state; if CloudPoint is a structure, editing ChkRec alone would leave the
                    ' list unchanged.
                    _DatLst.Item(ScnInd) = ChkRec
                End If
            End If
        Next
    End Sub

    Public Sub ApplyBoundary(ByVal PntLst As List(Of Point3d))
        Dim EntExt As Extents3d
        Dim ChkPnt As New Point3d
        ' The polygon's bounding box is computed once here and handed to PntInPoly for every
        ' record, rather than being rebuilt for each point.
        EntExt = SupExtPoint3d.Extents(PntLst)
        For ScnInd As Integer = 0 To _DatLst.Count - 1
            Dim ChkRec As CloudSupport.CloudPoint = _DatLst.Item(ScnInd)
            If ChkRec.S = CloudSupport.PointState.Active Then
                ChkPnt = New Point3d(ChkRec.X, ChkRec.Y, ChkRec.Z)
                ' Active records that PntInPoly places outside the polygon become Inactive; the
                ' trailing False is passed to SupExtMath unchanged.
                If SupExtMath.PntInPoly(ChkPnt, EntExt, PntLst, False) = False Then
                    ChkRec.S = CloudSupport.PointState.Inactive
                    _DatLst.Item(ScnInd) = ChkRec
                End If
            End If
        Next
    End Sub

    Public Sub ApplyClasses(ByVal ClsLst As List(Of Integer))
        ' The class codes in ClsLst are the ones excluded: an active record whose C is listed
        ' becomes Inactive, and every other record keeps its state.
        For ScnInd As Integer = 0 To _DatLst.Count - 1
            Dim ChkRec As CloudSupport.CloudPoint = _DatLst.Item(ScnInd)
            If ChkRec.S = CloudSupport.PointState.Active Then
                If ClsLst.Contains(ChkRec.C) Then
                    ChkRec.S = CloudSupport.PointState.Inactive
                    _DatLst.Item(ScnInd) = ChkRec
                End If
            End If
        Next
    End Sub

    Public Sub ApplyColorByClass(ByVal ClsDic As Dictionary(Of Integer, Color))
        ' Recolours active records whose class has an entry in ClsDic; records with unlisted
        ' classes keep their RGB, and inactive records are skipped.
        Dim ClsCol As Color = System.Drawing.Color.Empty
        For ScnInd As Integer = 0 To _DatLst.Count - 1
            Dim ChkRec As CloudSupport.CloudPoint = _DatLst.Item(ScnInd)
            If ChkRec.S = CloudSupport.PointState.Active Then
                If ClsDic.ContainsKey(ChkRec.C) Then
                    ClsCol = ClsDic.Item(ChkRec.C)
                    ChkRec.R = ClsCol.R
                    ChkRec.G = ClsCol.G
                    ChkRec.B = ClsCol.B
                    _DatLst.Item(ScnInd) = ChkRec
                End If
            End If
        Next
        ' The colour flag is raised even when no record matched, so later CL3 and PCD exports
        ' include RGB.
        _HasCol = True
    End Sub

    Public Sub ApplyFactor(ByVal BasElv As Double,
                           ByVal FacOpt As CloudSupport.FactorMode, ByVal FacVal As Double)
        ' Each mode works on the height above BasElv and then adds BasElv back. For BasElv 100 and
        ' Z 110, Multiply by 2 gives 100 + 10 × 2 = 120 and Divide by 2 gives 105, while Add and
        ' Subtract reduce to Z ± FacVal.
        Dim NewZvl As Double = 0.0
        For ScnInd As Integer = 0 To _DatLst.Count - 1
            Dim ChkRec As CloudSupport.CloudPoint = _DatLst.Item(ScnInd)
            If ChkRec.S = CloudSupport.PointState.Active Then
                NewZvl = ChkRec.Z
                Select Case FacOpt
                    Case CloudSupport.FactorMode.Add : NewZvl = BasElv + (NewZvl - BasElv + FacVal)
                    Case CloudSupport.FactorMode.Subtract : NewZvl = BasElv + (NewZvl - BasElv - FacVal)
                    Case CloudSupport.FactorMode.Multiply : NewZvl = BasElv + (NewZvl - BasElv) * FacVal
                    ' Double division does not throw, so a FacVal of 0 in Divide mode yields an
                    ' infinite Z, or NaN when Z equals BasElv.
                    Case CloudSupport.FactorMode.Divide : NewZvl = BasElv + (NewZvl - BasElv) / FacVal
                    ' Invert ignores BasElv and hands Z straight to GenDouble.Inverted.
                    Case CloudSupport.FactorMode.Invert : NewZvl = GenDouble.Inverted(NewZvl)
                End Select
                ' A FacOpt value that matches no Case leaves Z unchanged, but the record is still
                ' written back.
                ChkRec.Z = NewZvl
                _DatLst.Item(ScnInd) = ChkRec
            End If
        Next
    End Sub

    Public Sub ApplyRelative(ByVal HorTol As Double, ByVal VerTol As Double, ByVal RetInt As Integer)
        Dim PctCur As Integer
        Dim EltVer As Double
        Dim EltHor, CurNor, CurEas As Double
        Dim PctVal As Integer = Nothing
        Dim DelRec As New CloudSupport.CloudPoint
        ' Every active record is compared with every other active record, so the pass costs about
        ' Count² comparisons; the progress bar and DoEvents keep the host responsive meanwhile.
        Dim EndVal As Integer = _DatLst.Count - 1
        ProgressInit(ActEdt, "Evaluating:", 100 / 1)
        For ScnInd As Integer = 0 To EndVal
            Dim ChkRec As CloudSupport.CloudPoint = _DatLst.Item(ScnInd)
            If ChkRec.S = CloudSupport.PointState.Active Then
                For CmpInd As Integer = 0 To EndVal
                    If _DatLst.Item(CmpInd).S = CloudSupport.PointState.Active Then
                        ' A record is never compared with itself.
                        If ScnInd.Equals(CmpInd) = False Then
                            ' EltVer is positive when the scanned record lies above the compared
                            ' one. Two records are neighbours when their height gap is within
                            ' VerTol and their plan distance is within HorTol.
                            EltVer = _DatLst(ScnInd).Z - _DatLst(CmpInd).Z
                            If System.Math.Abs(EltVer) <= VerTol Then
                                CurEas = _DatLst(ScnInd).X - _DatLst(CmpInd).X
                                CurNor = _DatLst(ScnInd).Y - _DatLst(CmpInd).Y
                                ' This is plan distance only: offsets of 3 in X and 4 in Y give an
                                ' EltHor of 5 whatever the heights.
                                EltHor = System.Math.Sqrt((CurNor * CurNor) + (CurEas * CurEas))
                                If EltHor <= HorTol Then
                                    ' RetInt -1 deactivates the scanned record when it sits above
                                    ' a neighbour, and RetInt 1 deactivates the neighbour when it
                                    ' sits above the scanned record. Any other RetInt changes
                                    ' nothing, and an EltVer of exactly 0 marks neither record.
                                    If RetInt = -1 And EltVer > 0.0 Then
                                        DelRec = _DatLst(ScnInd)
                                        DelRec.S = CloudSupport.PointState.Inactive
                                        ' The inner loop keeps comparing the scanned record even
                                        ' after it is deactivated here, because the scanned
                                        ' record's state was checked only once, before that loop.
                                        _DatLst(ScnInd) = DelRec
                                    ElseIf RetInt = 1 And EltVer < 0.0 Then
                                        DelRec = _DatLst(CmpInd)
                                        DelRec.S = CloudSupport.PointState.Inactive
                                        _DatLst(CmpInd) = DelRec
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
                ' Assigning to an Integer rounds the percentage: with EndVal 200, ScnInd 3 gives
                ' 1.5, which is stored as 2. The bar is bumped only when this whole percentage
                ' changes.
                PctCur = ScnInd / EndVal * 100
                If PctCur <> PctVal Then
                    ProgressBump(ActEdt)
                    PctVal = PctCur
                    GenSystem.DoEvents()
                End If
            End If
        Next
        ProgressStop(ActEdt)
    End Sub

    Public Sub ApplyThrowOut(ByVal IntVal As Double, ByVal TolVal As Double)
        Dim RemVal As Double = 0.0
        For ScnInd As Integer = 0 To _DatLst.Count - 1
            Dim ChkRec As CloudSupport.CloudPoint = _DatLst.Item(ScnInd)
            If ChkRec.S = CloudSupport.PointState.Active Then
                ' This is the remainder above the next lower multiple of IntVal, because Int
                ' floors. For Z 12.3 and IntVal 0.5 it is 12.3 − 24 × 0.5 = 0.3, and for Z −0.2 it
                ' is −0.2 − (−1 × 0.5) = 0.3. Only the distance above the multiple counts, so
                ' 12.49 gives 0.49 and is dropped for a small TolVal even though it lies near
                ' 12.5.
                RemVal = ChkRec.Z - Int(ChkRec.Z / IntVal) * IntVal
                If System.Math.Abs(RemVal) > TolVal Then
                    ChkRec.S = CloudSupport.PointState.Inactive
                    _DatLst.Item(ScnInd) = ChkRec
                End If
            End If
        Next
    End Sub

    Public Sub Compact()
        ' The count guard matters: with an empty list, Count − 1 is −1, which cannot convert to
        ' the UInteger loop bound.
        If _DatLst.Count > 0 Then
            Dim DelLst As New List(Of UInteger)
            For ScnInd As UInteger = 0 To _DatLst.Count - 1
                Dim ChkRec As CloudSupport.CloudPoint = _DatLst.Item(ScnInd)
                If ChkRec.S = CloudSupport.PointState.Inactive Then
                    DelLst.Add(ScnInd)
                End If
            Next
            If DelLst.Count > 0 Then
                ' Indices are removed from the highest down, so each RemoveAt leaves the lower
                ' indices still pointing at their records. In ascending order, removing 2 and then
                ' 5 would delete the record that had been at 6.
                DelLst.Reverse()
                For Each DelInt As UInteger In DelLst
                    _DatLst.RemoveAt(DelInt)
                Next
            End If
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs the managed cleanup and tells the garbage collector that no finalizer call is
        ' needed.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Sub Dispose(ByVal Disposing As Boolean)
        If Me._Disposed = False Then
            ' Only an explicit Dispose clears the list; _Disposed is set either way, so a second
            ' call does nothing.
            If Disposing = True Then : Me._DatLst.Clear() : Me._DatLst = Nothing
            End If
        End If
        Me._Disposed = True
    End Sub

    Public Sub Import(ByVal FilNam As String, Optional ByVal HdrOnl As Boolean = False)
        ' Records are appended to the existing list rather than replacing it, so importing two
        ' files merges them. ArtDat is a multiplier of 1.0 applied only to CL3 coordinates. HdrOnl
        ' makes CL3, LAS, LAZ and MPB store the header count without reading points, makes PCG
        ' skip its points, and is ignored by the other formats.
        Dim ArtDat As Double = 1.0
        ' The extension is upper-cased, so .las and .LAS take the same branch; an extension that
        ' no Case lists reads nothing.
        Select Case Path.GetExtension(FilNam).ToUpper
            Case ".CL3"
                Using BinRdr As New BinaryReader(File.OpenRead(FilNam), Encoding.ASCII)
                    ' The first three characters act as a signature, and the stream is rewound so
                    ' that the 32-character description that follows includes them.
                    Dim EdrIdt As String = New String(BinRdr.ReadChars(3))
                    If EdrIdt = "CL3" Then
                        BinRdr.BaseStream.Seek(0, SeekOrigin.Begin)
                        Dim HdrDes As String = New String(BinRdr.ReadChars(32))
                        Dim PrjCod As String = New String(BinRdr.ReadChars(12))
                        Dim EasFac As String = New String(BinRdr.ReadChars(4))
                        Dim NorFac As String = New String(BinRdr.ReadChars(4))
                        ' Both factor strings must have '.' as their second character, as in
                        ' "1.00"; otherwise no records are read.
                        If EasFac.Substring(1, 1) = "." And NorFac.Substring(1, 1) = "." Then
                            ' The date, time and project fields take 12, 8 and 6 characters, and
                            ' the eight Single values after them are read only to advance the
                            ' stream.
                            Dim FilDte As String = New String(BinRdr.ReadChars(12))
                            Dim FilTim As String = New String(BinRdr.ReadChars(8))
                            Dim PrjDes As String = New String(BinRdr.ReadChars(6))
                            BinRdr.ReadSingle() : BinRdr.ReadSingle() : BinRdr.ReadSingle() : BinRdr.ReadSingle()
                            BinRdr.ReadSingle() : BinRdr.ReadSingle() : BinRdr.ReadSingle() : BinRdr.ReadSingle()
                            ' A ColBlk of 1 means each record carries three trailing colour bytes;
                            ' RecCnt alone decides how many records are read.
                            Dim ColBlk As Byte = BinRdr.ReadByte()
                            Dim RecInr As Integer = BinRdr.ReadUInt32()
                            Dim RecCnt As Integer = BinRdr.ReadUInt32()
                            Dim CodLen As Byte = BinRdr.ReadByte()
                            If HdrOnl = False Then
                                For CldInd As Integer = 1 To RecCnt
                                    Dim AddRec As New CloudSupport.CloudPoint
                                    AddRec.S = CloudSupport.PointState.Active
                                    AddRec.C = 0
                                    AddRec.X = GenDouble.MultiplyBy(BinRdr.ReadDouble(), ArtDat)
                                    AddRec.Y = GenDouble.MultiplyBy(BinRdr.ReadDouble(), ArtDat)
                                    AddRec.Z = GenDouble.MultiplyBy(BinRdr.ReadDouble(), ArtDat)
                                    ' Intensity is stored as a Single and scaled by 100, so 0.57
                                    ' becomes 57; Export divides by 100 again.
                                    AddRec.I = CShort(BinRdr.ReadSingle * 100)
                                    If ColBlk = 1 Then
                                        AddRec.R = BinRdr.ReadByte()
                                        AddRec.G = BinRdr.ReadByte()
                                        AddRec.B = BinRdr.ReadByte()
                                    End If
                                    UpdateExtents(AddRec)
                                    _DatLst.Add(AddRec)
                                Next
                            Else
                                _HdrCnt = CUInt(RecCnt)
                            End If
                        End If
                    Else
                        ' Exit Select leaves the Using block and skips the _ValFil = True that
                        ' follows, so a bad signature leaves the file marked invalid.
                        MsgBox("Invalid File Format! ", MsgBoxStyle.Information)
                        _ValFil = False
                        Exit Select
                    End If
                    BinRdr.Close()
                End Using
                _ValFil = True
            Case ".CSV"
                Using TxtRdr As New StreamReader(FilNam, Encoding.Default)
                    Dim ColLst As List(Of String)
                    Dim DatLin As String
                    While TxtRdr.Peek >= 0
                        ' Spaces are turned into commas after StripDouble, so space-separated and
                        ' comma-separated lines split the same way; only the first three columns
                        ' are read.
                        DatLin = StripDouble(TxtRdr.ReadLine()).Replace(" ", ",")
                        ColLst = New List(Of String)(DatLin.Split(","c))
                        ' A header row is recognised only by a first column of "X", which matches
                        ' the header Export writes.
                        If ColLst(0).Trim.ToUpper = "X" Then Continue While
                        Dim ScnPnt As New CloudSupport.CloudPoint
                        ScnPnt.S = CloudSupport.PointState.Active
                        ScnPnt.C = 0
                        ScnPnt.X = ToDouble(ColLst(0))
                        ScnPnt.Y = ToDouble(ColLst(1))
                        ScnPnt.Z = ToDouble(ColLst(2))
                        UpdateExtents(ScnPnt)
                        _DatLst.Add(ScnPnt)
                    End While
                    TxtRdr.Close()
                    _ValFil = True
                End Using
            Case ".E57"
                ' The E57 reader is an external executable, unpacked from SupportExec.bin in the
                ' application folder into the temp folder, run once, and deleted afterwards.
                Dim StoEdt As String = System.IO.Path.Combine(System.IO.Path.GetTempPath, "E57Unpack.exe")
                Dim CmpFil As String = System.IO.Path.Combine(My.Application.Info.DirectoryPath, "SupportExec.bin")
                GenCompression.DecompressFile(CmpFil, Path.GetFileName(StoEdt), Path.GetTempPath)
                ' A GUID-named folder keeps this run's CSV output apart from anything else in the
                ' temp folder.
                Dim TemDir As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)
                Directory.CreateDirectory(TemDir)
                Dim TimSrt As Date = Now
                EchoString(ActEdt, "DS> Unpacking E57 File ... ", False)
                GenSystem.DoEvents()
                Using PrcExc As New Process
                    With PrcExc
                        .StartInfo.UseShellExecute = False : .StartInfo.RedirectStandardOutput = True : .StartInfo.CreateNoWindow = True
                        .StartInfo.Arguments = GenStrings.InQuotes(FilNam, """") & " --dst " & GenStrings.InQuotes(TemDir, """")
                        ' Standard output is read to the end before WaitForExit, so the child
                        ' process cannot block on a full output pipe while this thread waits for
                        ' it to exit.
                        .StartInfo.FileName = StoEdt : .Start() : .StandardOutput.ReadToEnd() : .WaitForExit()
                    End With
                End Using
                EchoString(ActEdt, "DS> Unpacking E57 File ... " & (Now.Subtract(TimSrt)).TotalSeconds.ToString("0.0000 Seconds"), True)
                GenSystem.DoEvents()
                Dim FilArr As String() = Directory.GetFiles(TemDir, "*.csv")
                ' Points load only when the unpacker leaves exactly one CSV; zero or several files
                ' leave the list unchanged.
                If FilArr.Length = 1 Then
                    Using TxtRdr As New StreamReader(FilArr(0), Encoding.Default)
                        Dim ColLst As List(Of String)
                        Dim DatLin As String
                        While TxtRdr.Peek >= 0
                            DatLin = TxtRdr.ReadLine.Trim : ColLst = New List(Of String)(DatLin.Split(","c))
                            Dim ScnPnt As New CloudSupport.CloudPoint
                            ScnPnt.S = CloudSupport.PointState.Active
                            ScnPnt.C = 0
                            ScnPnt.X = ToDouble(ColLst(0))
                            ScnPnt.Y = ToDouble(ColLst(1))
                            ScnPnt.Z = ToDouble(ColLst(2))
                            ' Lines with exactly six columns also carry RGB, and any other width
                            ' keeps only X, Y and Z.
                            If ColLst.Count = 6 Then
                                ScnPnt.R = ToByte(ColLst(3))
                                ScnPnt.G = ToByte(ColLst(4))
                                ScnPnt.B = ToByte(ColLst(5))
                            End If
                            UpdateExtents(ScnPnt)
                            _DatLst.Add(ScnPnt)
                        End While
                        TxtRdr.Close()
                    End Using
                End If
                ' The temp folder and the unpacked executable are removed whether or not a CSV was
                ' found.
                Directory.Delete(TemDir, True)
                File.Delete(StoEdt)
                _ValFil = True
            Case ".LAS"
                Using BinRdr As New BinaryReader(File.OpenRead(FilNam), Encoding.ASCII)
                    Dim EdrIdt As String = ""
                    Dim MajVer As Byte = 0
                    Dim MinVer As Byte = 0
                    Dim VerStr As String = ""
                    Dim SysIdt As String = ""
                    Dim SofIdt As String = ""
                    Dim FilSki As UInteger = Nothing
                    Dim DatFor As Byte = 0
                    Dim RecLen As Short = 0
                    Dim RecCnt As ULong = Nothing
                    Dim VerJun As String = ""
                    Dim EasFac As Double = Nothing
                    Dim NorFac As Double = Nothing
                    Dim ElvFac As Double = Nothing
                    Dim EasOff As Double = Nothing
                    Dim NorOff As Double = Nothing
                    Dim ElvOff As Double = Nothing
                    BinRdr.BaseStream.Seek(0, SeekOrigin.Begin)
                    ' Header fields are read in this fixed sequence, each read advancing the
                    ' stream. Afterwards only the signature, version bytes, point data offset,
                    ' format, record length, count, scales, offsets and bounds are used.
                    EdrIdt = New String(BinRdr.ReadChars(4))
                    If EdrIdt = "LASF" Then
                        SysIdt = New String(BinRdr.ReadChars(20))
                        MajVer = BinRdr.ReadByte()
                        MinVer = BinRdr.ReadByte()
                        VerStr = New String(BinRdr.ReadChars(70))
                        FilSki = BinRdr.ReadInt32()
                        SofIdt = New String(BinRdr.ReadChars(4))
                        DatFor = BinRdr.ReadByte()
                        RecLen = BinRdr.ReadInt16()
                        RecCnt = BinRdr.ReadInt32()
                        VerJun = New String(BinRdr.ReadChars(20))
                        ' Scale and offset turn the stored integers into coordinates: a raw X of
                        ' 123456 with scale 0.01 and offset 500000 gives 501234.56.
                        EasFac = BinRdr.ReadDouble()
                        NorFac = BinRdr.ReadDouble()
                        ElvFac = BinRdr.ReadDouble()
                        EasOff = BinRdr.ReadDouble()
                        NorOff = BinRdr.ReadDouble()
                        ElvOff = BinRdr.ReadDouble()
                        ' Bounds go straight from the header into the shared extents fields,
                        ' replacing any earlier values; the points read below do not pass through
                        ' UpdateExtents.
                        _MaxEas = BinRdr.ReadDouble()
                        _MinEas = BinRdr.ReadDouble()
                        _MaxNor = BinRdr.ReadDouble()
                        _MinNor = BinRdr.ReadDouble()
                        _MaxElv = BinRdr.ReadDouble()
                        _MinElv = BinRdr.ReadDouble()
                        ' For version 1.4, twenty more bytes are skipped and the 64-bit point
                        ' count replaces the 32-bit one read above.
                        If MajVer = 1 And MinVer = 4 Then
                            BinRdr.ReadChars(20) : RecCnt = BinRdr.ReadUInt64()
                        End If
                        If HdrOnl = False Then
                            ' With Limits set, a file whose header box misses them is skipped
                            ' entirely.
                            If HeaderPass() = True Then
                                ' FilSki is the byte offset where point records begin, past any
                                ' header padding or variable-length records.
                                BinRdr.BaseStream.Seek(FilSki, SeekOrigin.Begin)
                                For ScnInd As Integer = 1 To RecCnt
                                    Dim AddRec As New CloudSupport.CloudPoint
                                    AddRec.S = CloudSupport.PointState.Active
                                    AddRec.X = BinRdr.ReadInt32 * EasFac + EasOff
                                    AddRec.Y = BinRdr.ReadInt32 * NorFac + NorOff
                                    AddRec.Z = BinRdr.ReadInt32 * ElvFac + ElvOff
                                    ' Each branch consumes exactly RecLen bytes, so the next
                                    ' record starts aligned; format 1 with length 28 reads 12 + 2
                                    ' + 1 + 1 + 1 + 1 + 2 + 8 = 28 bytes.
                                    If DatFor = 1 And RecLen = 28 Then
                                        AddRec.I = CUInt(BinRdr.ReadUInt16)
                                        BinRdr.ReadBytes(1)
                                        AddRec.C = CloudSupport.ClassValue(BinRdr.ReadByte)
                                        BinRdr.ReadByte()
                                        BinRdr.ReadByte()
                                        BinRdr.ReadUInt16()
                                        BinRdr.ReadDouble()
                                    ElseIf DatFor = 2 And RecLen = 25 Then
                                        AddRec.I = CUInt(BinRdr.ReadUInt16)
                                        BinRdr.ReadBytes(1)
                                        AddRec.C = CloudSupport.ClassValue(BinRdr.ReadByte)
                                        BinRdr.ReadByte()
                                        BinRdr.ReadUInt16()
                                        ' CByte keeps a 16-bit colour only when it is 255 or less;
                                        ' a larger channel value makes CByte throw
                                        ' OverflowException.
                                        AddRec.R = CByte(BinRdr.ReadUInt16)
                                        AddRec.G = CByte(BinRdr.ReadUInt16)
                                        AddRec.B = CByte(BinRdr.ReadUInt16)
                                    ElseIf DatFor = 2 And RecLen = 26 Then
                                        AddRec.I = CUInt(BinRdr.ReadUInt16)
                                        BinRdr.ReadBytes(1)
                                        AddRec.C = CloudSupport.ClassValue(BinRdr.ReadByte)
                                        BinRdr.ReadByte()
                                        BinRdr.ReadByte()
                                        BinRdr.ReadUInt16()
                                        AddRec.R = CByte(BinRdr.ReadUInt16)
                                        AddRec.G = CByte(BinRdr.ReadUInt16)
                                        AddRec.B = CByte(BinRdr.ReadUInt16)
                                    ElseIf DatFor = 7 Then
                                        AddRec.I = CUInt(BinRdr.ReadUInt16)
                                        BinRdr.ReadBytes(2)
                                        AddRec.C = CloudSupport.ClassValue(BinRdr.ReadByte)
                                        BinRdr.ReadBytes(RecLen - 23)
                                        AddRec.R = CByte(BinRdr.ReadUInt16 \ 256)
                                        AddRec.G = CByte(BinRdr.ReadUInt16 \ 256)
                                        AddRec.B = CByte(BinRdr.ReadUInt16 \ 256)
                                    Else
                                        ' Other formats keep only coordinates and class: 12 + 3 +
                                        ' 1 bytes are read and RecLen − 16 are skipped.
                                        BinRdr.ReadBytes(3)
                                        AddRec.C = CloudSupport.ClassValue(BinRdr.ReadByte)
                                        BinRdr.ReadBytes(RecLen - 16)
                                    End If
                                    ' A record survives only if its class is in ClassLimits.
                                    If _ClsLim.Contains(CByte(AddRec.C)) Then
                                        _DatLst.Add(AddRec)
                                    End If
                                Next
                            End If
                        Else
                            _HdrCnt = CUInt(RecCnt)
                        End If
                    Else
                        MsgBox("Invalid File Format! ", MsgBoxStyle.Information)
                        _ValFil = False
                        Exit Select
                    End If
                    BinRdr.Close()
                End Using
                _ValFil = True
            Case ".LAZ"
                Dim ClsVal As Byte = 0
                Dim LasRdr As New laszip.net.LASzip
                LasRdr.open_reader(FilNam, True)
                ' Finally closes the reader even when a read throws.
                Try
                Dim RecCnt As UInteger = LasRdr.header.number_of_point_records
                ' As with LAS, header bounds replace the shared extents, and the points are not
                ' passed through UpdateExtents.
                _MinEas = LasRdr.header.min_x
                _MinNor = LasRdr.header.min_y
                _MinElv = LasRdr.header.min_z
                _MaxEas = LasRdr.header.max_x
                _MaxNor = LasRdr.header.max_y
                _MaxElv = LasRdr.header.max_z
                If HdrOnl = False Then
                    If HeaderPass() = True Then
                        Dim DblLst As Double() = New Double(2) {}
                        Dim EleLst As UShort() = New UShort(4) {}
                        For ScnInd As Integer = 0 To RecCnt - 1
                            LasRdr.read_point()
                            ' get_coordinates fills the three doubles with X, Y and Z already
                            ' scaled and offset.
                            LasRdr.get_coordinates(DblLst)
                            ClsVal = CloudSupport.ClassValue(LasRdr.point.classification)
                            ' rgb holds 16-bit channels, and integer division by 256 keeps the
                            ' high byte, so 65280 becomes 255.
                            EleLst = LasRdr.point.rgb
                            ' As with LAS, points whose class is not in ClassLimits are dropped;
                            ' intensity is not copied from LAZ records.
                            If _ClsLim.Contains(ClsVal) Then
                                Dim AddRec As New CloudSupport.CloudPoint
                                AddRec.S = CloudSupport.PointState.Active
                                AddRec.X = DblLst(0)
                                AddRec.Y = DblLst(1)
                                AddRec.Z = DblLst(2)
                                AddRec.C = ClsVal
                                AddRec.R = CByte(EleLst(0) \ 256)
                                AddRec.G = CByte(EleLst(1) \ 256)
                                AddRec.B = CByte(EleLst(2) \ 256)
                                _DatLst.Add(AddRec)
                            End If
                        Next
                    End If
                Else
                    _HdrCnt = RecCnt
                End If
                Finally
                LasRdr.close_reader()
                End Try
                _ValFil = True
            Case ".MPB"
                Using MpbRdr As New BinaryReader(File.OpenRead(FilNam), Encoding.ASCII)
                    Dim MpdTyp As String = New String(MpbRdr.ReadChars(5))
                    ' The five-character type ends in "01" or "02" to choose the record layout;
                    ' the Int32 after it is read into FilVer but not used further.
                    If MpdTyp.StartsWith("MPB") Then
                        Dim FilVer As Integer = MpbRdr.ReadInt32
                        Dim RecCnt As UInteger = MpbRdr.ReadInt32
                        ' Bounds are stored minima first, the order in which Export writes them.
                        _MinEas = MpbRdr.ReadDouble
                        _MinNor = MpbRdr.ReadDouble
                        _MinElv = MpbRdr.ReadDouble
                        _MaxEas = MpbRdr.ReadDouble
                        _MaxNor = MpbRdr.ReadDouble
                        _MaxElv = MpbRdr.ReadDouble
                        If HdrOnl = False Then
                            If HeaderPass() = True Then
                                ' MPB01 records hold only three doubles; a suffix other than 01 or
                                ' 02 passes the signature check but reads no points.
                                If MpdTyp.EndsWith("01") Then
                                    For ScnInd As UInteger = 1 To RecCnt
                                        Dim AddRec As New CloudSupport.CloudPoint
                                        AddRec.S = CloudSupport.PointState.Active
                                        AddRec.C = 0
                                        AddRec.X = MpbRdr.ReadDouble
                                        AddRec.Y = MpbRdr.ReadDouble
                                        AddRec.Z = MpbRdr.ReadDouble
                                        _DatLst.Add(AddRec)
                                    Next
                                ElseIf MpdTyp.EndsWith("02") Then
                                    ' MPB02 records add an Int32 intensity and four Int16 values
                                    ' for class and RGB, the layout Export writes.
                                    For ScnInd As UInteger = 1 To RecCnt
                                        Dim AddRec As New CloudSupport.CloudPoint
                                        AddRec.S = CloudSupport.PointState.Active
                                        AddRec.X = MpbRdr.ReadDouble
                                        AddRec.Y = MpbRdr.ReadDouble
                                        AddRec.Z = MpbRdr.ReadDouble
                                        AddRec.I = CShort(MpbRdr.ReadInt32)
                                        AddRec.C = MpbRdr.ReadInt16
                                        AddRec.R = CByte(MpbRdr.ReadInt16)
                                        AddRec.G = CByte(MpbRdr.ReadInt16)
                                        AddRec.B = CByte(MpbRdr.ReadInt16)
                                        _DatLst.Add(AddRec)
                                    Next
                                End If
                            End If
                        Else
                            _HdrCnt = RecCnt
                        End If
                    Else
                        MsgBox("Invalid File Format! ", MsgBoxStyle.Information)
                        _ValFil = False
                        Exit Select
                    End If
                    MpbRdr.Close()
                End Using
                _ValFil = True
            Case ".PCD"
                Using PcdRdr As New StreamReader(FilNam)
                    ' Only files whose first line contains "PCD" are read; the next ten lines are
                    ' taken as VERSION through DATA in exactly that order, with each keyword
                    ' stripped.
                    Dim FilTyp As String = PcdRdr.ReadLine()
                    If FilTyp.Contains("PCD") Then
                        Dim FilVer As String = PcdRdr.ReadLine().Replace("VERSION", "").Trim
                        Dim FilFld As String = PcdRdr.ReadLine().Replace("FIELDS", "").Trim
                        Dim FilSze As String = PcdRdr.ReadLine().Replace("SIZE", "").Trim
                        Dim FilTyl As String = PcdRdr.ReadLine().Replace("TYPE", "").Trim
                        Dim FilCnt As String = PcdRdr.ReadLine().Replace("COUNT", "").Trim
                        Dim FilWdh As String = PcdRdr.ReadLine().Replace("WIDTH", "").Trim
                        Dim FilHgt As String = PcdRdr.ReadLine().Replace("HEIGHT", "").Trim
                        Dim FilWiv As String = PcdRdr.ReadLine().Replace("VIEWPOINT", "").Trim
                        Dim FilPts As String = PcdRdr.ReadLine().Replace("POINTS", "").Trim
                        Dim FilDat As String = PcdRdr.ReadLine().Replace("DATA", "").Trim
                        ' Only ASCII data is parsed; any other DATA value leaves the list
                        ' unchanged.
                        If FilDat.ToUpper = "ASCII" Then
                            Dim ColInt As Integer = Nothing
                            ' POINTS alone sets how many lines are read; WIDTH and HEIGHT are not
                            ' consulted.
                            Dim RecCnt As Integer = DotNetSupp.GenStrings.ToInteger(FilPts)
                            For RecInr As Long = 1 To RecCnt
                                Dim LinDat As String = PcdRdr.ReadLine
                                Dim ColLst As New List(Of String)(LinDat.Split(" "c))
                                Dim AddRec As New CloudSupport.CloudPoint
                                AddRec.S = CloudSupport.PointState.Active
                                AddRec.C = 0
                                AddRec.X = DotNetSupp.GenStrings.ToDouble(ColLst(0))
                                AddRec.Y = DotNetSupp.GenStrings.ToDouble(ColLst(1))
                                AddRec.Z = DotNetSupp.GenStrings.ToDouble(ColLst(2))
                                If ColLst.Count >= 4 Then
                                    ' The fourth column is a packed integer colour: 16744448
                                    ' (0xFF8000) unpacks to R 255, G 128 and B 0.
                                    ColInt = DotNetSupp.GenStrings.ToInteger(ColLst(3))
                                    AddRec.R = CByte(ColInt >> 16 And 255)
                                    AddRec.G = CByte(ColInt >> 8 And 255)
                                    AddRec.B = CByte(ColInt And 255)
                                End If
                                UpdateExtents(AddRec)
                                _DatLst.Add(AddRec)
                            Next
                        End If
                    End If
                    PcdRdr.Close()
                End Using
                _ValFil = True
            Case ".PCG"
                Using BinRdr As New BinaryReader(File.OpenRead(FilNam), Encoding.ASCII)
                    BinRdr.BaseStream.Seek(0, SeekOrigin.Begin)
                    Dim FilTyp As String = New String(BinRdr.ReadChars(3))
                    ' After the signature and two version bytes, fourteen bytes are skipped before
                    ' the six bound doubles and three offset doubles.
                    If FilTyp.StartsWith("PCG") Then
                        Dim MajVer As Byte = BinRdr.ReadByte
                        Dim MinVer As Byte = BinRdr.ReadByte
                        BinRdr.ReadBytes(6)
                        BinRdr.ReadBytes(8)
                        _MinEas = BinRdr.ReadDouble
                        _MinNor = BinRdr.ReadDouble
                        _MinElv = BinRdr.ReadDouble
                        _MaxEas = BinRdr.ReadDouble
                        _MaxNor = BinRdr.ReadDouble
                        _MaxElv = BinRdr.ReadDouble
                        Dim OutZ As Double = BinRdr.ReadDouble
                        Dim OutX As Double = BinRdr.ReadDouble
                        Dim OutY As Double = BinRdr.ReadDouble
                        ' Point records start at a fixed byte offset. The offsets read above are
                        ' added to each stored Single: OutZ goes to X, OutX to Y and OutY to Z.
                        BinRdr.BaseStream.Seek(19063, SeekOrigin.Begin)
                        If HdrOnl = False Then
                            ' Each record takes 19 bytes (three Singles, four skipped bytes and
                            ' three colour bytes), and the loop stops once fewer than 20 bytes
                            ' remain.
                            While BinRdr.BaseStream.Position <= BinRdr.BaseStream.Length - 20
                                Dim AddRec As New CloudSupport.CloudPoint
                                AddRec.S = CloudSupport.PointState.Active
                                AddRec.C = 0
                                AddRec.X = OutZ + BinRdr.ReadSingle
                                AddRec.Y = OutX + BinRdr.ReadSingle
                                AddRec.Z = OutY + BinRdr.ReadSingle
                                BinRdr.ReadBytes(4)
                                AddRec.R = BinRdr.ReadByte
                                AddRec.G = BinRdr.ReadByte
                                AddRec.B = BinRdr.ReadByte
                                _DatLst.Add(AddRec)
                            End While
                        End If
                    Else
                        MsgBox("Invalid File Format! ", MsgBoxStyle.Information)
                        _ValFil = False
                        Exit Select
                    End If
                    BinRdr.Close()
                End Using
                _ValFil = True
            Case ".PTS"
                Using PntRdr As New StreamReader(FilNam)
                    ' The first line gives the record count through Val, which reads its leading
                    ' number, and exactly that many lines are then parsed.
                    Dim RecCnt As Long = Val(PntRdr.ReadLine.Trim)
                    For RecInr As Long = 1 To RecCnt
                        Dim LinDat As String = PntRdr.ReadLine
                        Dim ColLst As New List(Of String)(LinDat.Split(" "c))
                        Dim AddRec As New CloudSupport.CloudPoint
                        AddRec.S = CloudSupport.PointState.Active
                        AddRec.C = 0
                        AddRec.X = DotNetSupp.GenStrings.ToDouble(ColLst(0))
                        AddRec.Y = DotNetSupp.GenStrings.ToDouble(ColLst(1))
                        AddRec.Z = DotNetSupp.GenStrings.ToDouble(ColLst(2))
                        ' A fourth column is taken as the class and columns five to seven as RGB,
                        ' the seven-column layout Export writes.
                        If ColLst.Count >= 4 Then
                            AddRec.C = CType(ColLst(3), Short)
                        End If
                        If ColLst.Count >= 7 Then
                            AddRec.R = DotNetSupp.GenStrings.ToByte(ColLst(4))
                            AddRec.G = DotNetSupp.GenStrings.ToByte(ColLst(5))
                            AddRec.B = DotNetSupp.GenStrings.ToByte(ColLst(6))
                        End If
                        UpdateExtents(AddRec)
                        _DatLst.Add(AddRec)
                    Next
                    ' The count is stored even though every record is read, so HeaderCount matches
                    ' the file's first line here.
                    _HdrCnt = CUInt(RecCnt)
                    PntRdr.Close()
                End Using
                _ValFil = True
            Case ".XYZ"
                Dim ColSpt As String = ""
                Dim VerPnt As String = ""
                Using PntRdr As New StreamReader(FilNam, Encoding.Default)
                    While PntRdr.Peek >= 0
                        VerPnt = PntRdr.ReadLine.Trim
                        ' The separator is fixed by the first line that contains a comma or a
                        ' space, with the comma taking precedence, and is then used for every
                        ' later line.
                        If ColSpt.Length = 0 Then
                            If VerPnt.Contains(",") Then
                                ColSpt = ","
                            ElseIf VerPnt.Contains(" ") Then
                                ColSpt = " "
                            End If
                        End If
                        VerPnt = GenStrings.StripDouble(VerPnt)
                        Dim ColLst As New List(Of String)(VerPnt.Split(CChar(ColSpt)))
                        Dim AddRec As New CloudSupport.CloudPoint
                        AddRec.S = CloudSupport.PointState.Active
                        AddRec.C = 0
                        AddRec.X = ToDouble(ColLst(0))
                        AddRec.Y = ToDouble(ColLst(1))
                        AddRec.Z = ToDouble(ColLst(2))
                        UpdateExtents(AddRec)
                        _DatLst.Add(AddRec)
                    End While
                    PntRdr.Close()
                End Using
                _ValFil = True
            Case ".XYZC", ".XYZI"
                ' Here ColSpt holds the extension, not a separator; it decides whether the fourth
                ' column is read as class (.XYZC) or as intensity (.XYZI).
                Dim ColSpt As String = Path.GetExtension(FilNam).ToUpper
                Using PntRdr As New StreamReader(FilNam)
                    While PntRdr.Peek >= 0
                        Dim VerPnt As String = PntRdr.ReadLine
                        ' Commas and spaces both separate values, and empty entries are dropped so
                        ' that repeated separators do not create blank columns.
                        Dim ColLst As New List(Of String)(VerPnt.Split(New Char() {","c, " "c}, StringSplitOptions.RemoveEmptyEntries))
                        Dim AddRec As New CloudSupport.CloudPoint
                        AddRec.S = CloudSupport.PointState.Active
                        AddRec.C = 0
                        AddRec.X = ToDouble(ColLst(0))
                        AddRec.Y = ToDouble(ColLst(1))
                        AddRec.Z = ToDouble(ColLst(2))
                        If ColSpt = ".XYZC" Then
                            AddRec.C = CType(ToInteger(ColLst(3)), Short)
                        ElseIf ColSpt = ".XYZI" Then
                            AddRec.I = CType(ToInteger(ColLst(3)), Short)
                        End If
                        UpdateExtents(AddRec)
                        _DatLst.Add(AddRec)
                    End While
                    PntRdr.Close()
                End Using
                _ValFil = True
        End Select
    End Sub

    Public Function Export(ByVal FilNam As String) As Boolean
        ' Compact runs first and permanently removes inactive records from this instance. The
        ' result stays False unless a branch completes, so an unknown extension returns False.
        Compact() : Export = False
        Select Case Path.GetExtension(FilNam).ToUpper
            Case ".CL3"
                ' CL3 output mirrors the reader. It writes fixed header text, eight zero Singles,
                ' the colour flag, a UInt32 of 1, the count and a final byte. Each record then
                ' holds three doubles, its intensity divided by 100, and RGB when _HasCol is True.
                Dim ArtDat As Double = 1.0 : Dim ColBlk As Byte = IIf(_HasCol, 1, 0)
                Using BinWrt As New BinaryWriter(File.Open(FilNam, FileMode.Create))
                    BinWrt.Seek(0, SeekOrigin.Begin)
                    WriteString(BinWrt, "CL3_0.7", 32, False)
                    WriteString(BinWrt, "ABC1000", 12, False)
                    ' Both factor fields are "1.00", which satisfies the reader's check for '.' as
                    ' the second character.
                    WriteString(BinWrt, "1.00", 0, False)
                    WriteString(BinWrt, "1.00", 0, False)
                    WriteString(BinWrt, "000001", 12, False)
                    WriteString(BinWrt, Format(Now, "yyyyMMdd"), 0, False)
                    WriteString(BinWrt, Format(Now, "HHmmss"), 0, False)
                    WriteSingle(BinWrt, 0.0F, 1)
                    WriteSingle(BinWrt, 0.0F, 1)
                    WriteSingle(BinWrt, 0.0F, 1)
                    WriteSingle(BinWrt, 0.0F, 1)
                    WriteSingle(BinWrt, 0.0F, 1)
                    WriteSingle(BinWrt, 0.0F, 1)
                    WriteSingle(BinWrt, 0.0F, 1)
                    WriteSingle(BinWrt, 0.0F, 1)
                    WriteByte(BinWrt, ColBlk, 1)
                    WriteUInt32(BinWrt, 1, 1)
                    WriteUInt32(BinWrt, _DatLst.Count, 1)
                    WriteByte(BinWrt, CByte(1), 1)
                    For RecInd As Integer = 0 To _DatLst.Count - 1
                        Dim OutRec As CloudSupport.CloudPoint = _DatLst(RecInd)
                        WriteDouble(BinWrt, OutRec.X * ArtDat, 1)
                        WriteDouble(BinWrt, OutRec.Y * ArtDat, 1)
                        WriteDouble(BinWrt, OutRec.Z * ArtDat, 1)
                        WriteSingle(BinWrt, CSng(OutRec.I / 100), 1)
                        If _HasCol Then
                            WriteByte(BinWrt, OutRec.R, 1)
                            WriteByte(BinWrt, OutRec.G, 1)
                            WriteByte(BinWrt, OutRec.B, 1)
                        End If
                    Next
                    BinWrt.Close()
                End Using
                Export = True
            Case ".CSV"
                Using TxtWrt As New StreamWriter(FilNam, False, Encoding.ASCII)
                    ' The Class column appears only when _HasCls is True, and the header row is
                    ' the one the CSV reader skips.
                    If _HasCls = False Then
                        TxtWrt.WriteLine("X,Y,Z")
                        For RecInd As Integer = 0 To _DatLst.Count - 1
                            Dim OutRec As CloudSupport.CloudPoint = _DatLst(RecInd)
                            TxtWrt.WriteLine("{0},{1},{2}", OutRec.X, OutRec.Y, OutRec.Z)
                        Next
                    Else
                        TxtWrt.WriteLine("X,Y,Z,Class")
                        For RecInd As Integer = 0 To _DatLst.Count - 1
                            Dim OutRec As CloudSupport.CloudPoint = _DatLst(RecInd)
                            TxtWrt.WriteLine("{0},{1},{2},{3}", OutRec.X, OutRec.Y, OutRec.Z, OutRec.C)
                        Next
                    End If
                    TxtWrt.Close()
                End Using
                Export = True
            Case ".LAS"
                ' Coordinates are stored as integers in hundredths relative to the minimum bounds:
                ' X 501234.567 with _MinEas 501000 becomes CInt(23456.7) = 23457, so precision is
                ' limited to 0.01.
                Dim ArtDat As Double = 0.01
                Dim SofIdt As String = "WINPC OTHER"
                Dim SysIdt As String = "AlreMex CloudFile Driver"
                Using BinWrt As New BinaryWriter(File.Open(FilNam, FileMode.Create))
                    BinWrt.Seek(0, SeekOrigin.Begin)
                    WriteString(BinWrt, "LASF", 0, False)
                    WriteUShort(BinWrt, 0, 1)                 ''FilSrc
                    WriteUShort(BinWrt, 0, 1)                 ''ProId1
                    WriteUInt32(BinWrt, 0, 1)                 ''ProId23
                    WriteUShort(BinWrt, 0, 1)                 ''ProId45
                    WriteUShort(BinWrt, 0, 1)                 ''ProId67
                    WriteString(BinWrt, vbNullChar, 8, False)
                    WriteByte(BinWrt, CByte(1), 1)            ''VerMaj
                    WriteByte(BinWrt, CByte(2), 1)            ''VerMin
                    WriteString(BinWrt, SofIdt, 32, False)    ''SofIdt
                    WriteString(BinWrt, SysIdt, 32, False)    ''SysIdt
                    WriteUShort(BinWrt, CUShort(0), 1)        ''CalYea
                    WriteUShort(BinWrt, CUShort(0), 1)        ''CalDay
                    ' EtbSrt remembers where the placeholder header fields start, so they can be
                    ' overwritten once the records are written.
                    Dim EtbSrt As Integer = BinWrt.BaseStream.Position
                    WriteUInt16(BinWrt, 0, 1)                 ''EtbSiz
                    WriteUInt32(BinWrt, CUInt(0), 1)          ''EstPos
                    WriteUInt32(BinWrt, CUInt(0), 1)          ''NumVlr
                    ' Point format 2 with 26-byte records is the combination the LAS reader
                    ' handles in its RecLen = 26 branch.
                    WriteByte(BinWrt, CByte(2), 1)            ''DatFor
                    WriteUShort(BinWrt, CUShort(26), 1)       ''RecLen
                    WriteUInt32(BinWrt, _DatLst.Count, 1)     ''RecCnt
                    WriteUInt32(BinWrt, CUInt(0), 5)          ''PntCnt
                    WriteDouble(BinWrt, ArtDat, 1)            ''EasFac
                    WriteDouble(BinWrt, ArtDat, 1)            ''NorFac
                    WriteDouble(BinWrt, ArtDat, 1)            ''ElvFac
                    ' The offsets equal the minimum bounds, so every stored coordinate integer is
                    ' zero or positive.
                    WriteDouble(BinWrt, _MinEas, 1)           ''EasOff
                    WriteDouble(BinWrt, _MinNor, 1)           ''NorOff
                    WriteDouble(BinWrt, _MinElv, 1)           ''ElvOff
                    WriteDouble(BinWrt, _MaxEas, 1)           ''MaxEas
                    WriteDouble(BinWrt, _MinEas, 1)           ''MinEas
                    WriteDouble(BinWrt, _MaxNor, 1)           ''MaxNor
                    WriteDouble(BinWrt, _MinNor, 1)           ''MinNor
                    WriteDouble(BinWrt, _MaxElv, 1)           ''MaxElv
                    WriteDouble(BinWrt, _MinElv, 1)           ''MinElv
                    ' RecSrt is the stream position where point records begin, known only once the
                    ' header is complete.
                    Dim RecSrt As Integer = BinWrt.BaseStream.Position
                    For RecInd As Integer = 0 To _DatLst.Count - 1
                        Dim OutRec As CloudSupport.CloudPoint = _DatLst.Item(RecInd)
                        WriteInt32(BinWrt, CInt(((OutRec.X - _MinEas) / ArtDat)), 1)
                        WriteInt32(BinWrt, CInt(((OutRec.Y - _MinNor) / ArtDat)), 1)
                        WriteInt32(BinWrt, CInt(((OutRec.Z - _MinElv) / ArtDat)), 1)
                        ' Field order matches the reader's format 2, length 26 branch: intensity,
                        ' one flag byte, class, two more bytes, a 16-bit field and three 16-bit
                        ' colours.
                        WriteUShort(BinWrt, CUShort(OutRec.I), 1)
                        WriteByte(BinWrt, CByte(0), 1)
                        WriteByte(BinWrt, CByte(OutRec.C), 1)
                        WriteByte(BinWrt, CByte(0), 1)
                        WriteByte(BinWrt, CByte(0), 1)
                        WriteShort(BinWrt, CShort(0), 1)
                        ' 8-bit colours are written unscaled into 16-bit slots, and the reader's
                        ' CByte turns them back into the same byte.
                        WriteUShort(BinWrt, CUShort(OutRec.R), 1)
                        WriteUShort(BinWrt, CUShort(OutRec.G), 1)
                        WriteUShort(BinWrt, CUShort(OutRec.B), 1)
                    Next
                    ' Returns to the placeholder at EtbSrt and overwrites it with RecSrt before
                    ' the writer is closed.
                    BinWrt.Seek(EtbSrt, SeekOrigin.Begin)
                    WriteUInt16(BinWrt, CUShort(RecSrt), 1)
                    WriteUInt64(BinWrt, CULng(RecSrt), 1)
                    BinWrt.Close()
                End Using
                Export = True
            Case ".LAZ"
                Dim LasWrt As New laszip.net.LASzip
                ' When clean fails, nothing is written and Export stays False.
                Dim ReqVal As Integer = LasWrt.clean
                If ReqVal = 0 Then 'Clean returns 0 if OK
                    LasWrt.header.number_of_point_records = _DatLst.Count
                    LasWrt.header.extended_number_of_point_records = _DatLst.Count
                    LasWrt.header.min_x = _MinEas
                    LasWrt.header.min_y = _MinNor
                    LasWrt.header.min_z = _MinElv
                    LasWrt.header.max_x = _MaxEas
                    LasWrt.header.max_y = _MaxNor
                    LasWrt.header.max_z = _MaxElv
                    LasWrt.header.x_offset = DotNetSupp.GenDouble.RoundBy(_MinEas, -1000)
                    LasWrt.header.y_offset = DotNetSupp.GenDouble.RoundBy(_MinNor, -1000)
                    LasWrt.header.z_offset = DotNetSupp.GenDouble.RoundBy(_MinElv, -100)
                    ReqVal = LasWrt.open_writer(FilNam, True)
                    If ReqVal = 0 Then 'Open_Writer returns 0 if OK
                        Dim DblLst As Double() = New Double(2) {}
                        For RecInd As Integer = 0 To _DatLst.Count - 1
                            Dim OutRec As CloudSupport.CloudPoint = _DatLst(RecInd)
                            DblLst(0) = OutRec.X
                            DblLst(1) = OutRec.Y
                            DblLst(2) = OutRec.Z
                            LasWrt.set_coordinates(DblLst)
                            LasWrt.point.classification = CByte(OutRec.C)
                            ' 8-bit colours are scaled to 16 bits by multiplying by 256, so 255
                            ' becomes 65280; the fourth rgb element is set to 255.
                            LasWrt.point.rgb(0) = CUShort(OutRec.R * 256)
                            LasWrt.point.rgb(1) = CUShort(OutRec.G * 256)
                            LasWrt.point.rgb(2) = CUShort(OutRec.B * 256)
                            LasWrt.point.rgb(3) = 255
                            ReqVal = LasWrt.write_point
                            ' The first failing write_point stops the loop, and that status
                            ' decides the result; close_writer still runs, but its return value
                            ' does not affect Export.
                            If ReqVal <> 0 Then Exit For
                        Next
                        Dim CloVal As Integer = LasWrt.close_writer   'Close returns 0 if OK
                        Export = IIf(ReqVal = 0, True, False)
                        LasWrt = Nothing
                    End If
                End If
            Case ".MPB"
                ' Project.DwgCodeGet supplies the integer written where the MPB reader reads
                ' FilVer.
                Dim PrjCod As Integer = GenStrings.ToInteger(Project.DwgCodeGet)
                Using BinWrt As New BinaryWriter(File.Open(FilNam, FileMode.Create), Encoding.ASCII)
                    WriteString(BinWrt, "MPB02", 0, False)
                    WriteInt32(BinWrt, PrjCod, 1)
                    ' Write(Integer) emits four bytes, which matches the reader's ReadInt32 for
                    ' the count.
                    BinWrt.Write(_DatLst.Count)            ''RecCnt
                    BinWrt.Write(_MinEas)                         ''MinEas
                    BinWrt.Write(_MinNor)                         ''MinNor
                    BinWrt.Write(_MinElv)                         ''MinElv
                    BinWrt.Write(_MaxEas)                         ''MaxEas
                    BinWrt.Write(_MaxNor)                         ''MaxNor
                    BinWrt.Write(_MaxElv)                         ''MaxElv
                    For RecInd As Integer = 0 To _DatLst.Count - 1
                        Dim OutRec As CloudSupport.CloudPoint = _DatLst.Item(RecInd)
                        WriteDouble(BinWrt, OutRec.X, 1)
                        WriteDouble(BinWrt, OutRec.Y, 1)
                        WriteDouble(BinWrt, OutRec.Z, 1)
                        ' The record layout matches the MPB02 branch of Import.
                        WriteInt32(BinWrt, CInt(OutRec.I), 1)
                        WriteInt16(BinWrt, CShort(OutRec.C), 1)
                        WriteInt16(BinWrt, CShort(OutRec.R), 1)
                        WriteInt16(BinWrt, CShort(OutRec.G), 1)
                        WriteInt16(BinWrt, CShort(OutRec.B), 1)
                    Next
                    BinWrt.Close()
                End Using
                Export = True
            Case ".PCD"
                Using PdcWrt As New StreamWriter(FilNam, False, Encoding.ASCII)
                    PdcWrt.WriteLine("# .PCD v.7 - Point Cloud Data file format")
                    PdcWrt.WriteLine("VERSION .7")
                    ' The rgb field is listed only when _HasCol is True, which matches the
                    ' four-column lines written below.
                    PdcWrt.WriteLine("FIELDS x y z" & IIf(_HasCol, " rgb", ""))
                    PdcWrt.WriteLine("SIZE 4 4 4 4")
                    PdcWrt.WriteLine("TYPE F F F F")
                    PdcWrt.WriteLine("COUNT 1 1 1 1")
                    ' WIDTH and HEIGHT carry the plan extents of the cloud, and POINTS gives the
                    ' line count the PCD reader relies on.
                    PdcWrt.WriteLine("WIDTH " & (_MaxEas - _MinEas))
                    PdcWrt.WriteLine("HEIGHT " & (_MaxNor - _MinNor))
                    PdcWrt.WriteLine("VIEWPOINT 0 0 0 1 0 0 0")
                    PdcWrt.WriteLine("POINTS " & _DatLst.Count)
                    PdcWrt.WriteLine("DATA ascii")
                    If _HasCol = False Then
                        For RecInd As Integer = 0 To _DatLst.Count - 1
                            Dim OutRec As CloudSupport.CloudPoint = _DatLst(RecInd)
                            PdcWrt.WriteLine("{0} {1} {2}", OutRec.X, OutRec.Y, OutRec.Z)
                        Next
                    Else
                        For RecInd As Integer = 0 To _DatLst.Count - 1
                            Dim OutRec As CloudSupport.CloudPoint = _DatLst(RecInd)
                            ' Colour is packed as R × 65536 + G × 256 + B; R 255, G 128 and B 0
                            ' give 16744448, which the reader unpacks again.
                            Dim CurVal As Integer = (CInt(OutRec.R) << 16 Or CInt(OutRec.G) << 8 Or OutRec.B)
                            PdcWrt.WriteLine("{0} {1} {2} {3}", OutRec.X, OutRec.Y, OutRec.Z, CurVal)
                        Next
                    End If
                    PdcWrt.Close()
                End Using
                Export = True
            Case ".PTS"
                Using PntWrt As New StreamWriter(FilNam, False, Encoding.ASCII)
                    ' The count line comes first because the PTS reader parses exactly that many
                    ' lines.
                    PntWrt.WriteLine(_DatLst.Count)
                    For RecInr As Integer = 0 To _DatLst.Count - 1
                        Dim LinDat As CloudSupport.CloudPoint = _DatLst.Item(RecInr)
                        ' Seven columns put class and RGB where the PTS reader expects them.
                        PntWrt.WriteLine("{0} {1} {2} {3} {4} {5} {6}", LinDat.X, LinDat.Y, LinDat.Z, LinDat.C, LinDat.R, LinDat.G, LinDat.B)
                    Next
                    PntWrt.Close()
                End Using
                Export = True
            Case ".XYZ"
                Using PntWrt As New StreamWriter(FilNam, False, Encoding.ASCII)
                    For RecInr As Integer = 0 To _DatLst.Count - 1
                        Dim LinDat As CloudSupport.CloudPoint = _DatLst.Item(RecInr)
                        ' Space-separated with no header row, which the XYZ reader splits on the
                        ' first separator it finds.
                        PntWrt.WriteLine("{0} {1} {2}", LinDat.X, LinDat.Y, LinDat.Z)
                    Next
                    PntWrt.Close()
                End Using
                Export = True
            Case ".XYZC"
                Using PntWrt As New StreamWriter(FilNam, False, Encoding.ASCII)
                    For RecInr As Integer = 0 To _DatLst.Count - 1
                        Dim LinDat As CloudSupport.CloudPoint = _DatLst.Item(RecInr)
                        ' The fourth column is the class, read back by the .XYZC branch of Import.
                        PntWrt.WriteLine("{0} {1} {2} {3}", LinDat.X, LinDat.Y, LinDat.Z, LinDat.C)
                    Next
                    PntWrt.Close()
                End Using
                Export = True
            Case ".XYZI"
                Using PntWrt As New StreamWriter(FilNam, False, Encoding.ASCII)
                    For RecInr As Integer = 0 To _DatLst.Count - 1
                        Dim LinDat As CloudSupport.CloudPoint = _DatLst.Item(RecInr)
                        ' The fourth column is the intensity, read back by the .XYZI branch of
                        ' Import.
                        PntWrt.WriteLine("{0} {1} {2} {3}", LinDat.X, LinDat.Y, LinDat.Z, LinDat.I)
                    Next
                    PntWrt.Close()
                End Using
                Export = True
        End Select
    End Function

    Public Sub SetClassValue(ByVal ClaVal As Short)
        Dim ChkRec As New CloudSupport.CloudPoint
        ' Overwrites the class of every record, active or inactive, with ClaVal.
        For ScnInd As Integer = 0 To _DatLst.Count - 1
            ChkRec = _DatLst.Item(ScnInd)
            ChkRec.C = ClaVal
            _DatLst.Item(ScnInd) = ChkRec
        Next
    End Sub

    ''CloudFile Functions

    Private Function ColorValid(ByVal ChkRec As CloudSupport.CloudPoint) As Boolean
        ' Black (0, 0, 0) counts as no colour, and any nonzero channel makes the record count as
        ' coloured.
        If ChkRec.R > 0 Or ChkRec.G > 0 Or ChkRec.B > 0 Then Return True
        Return False
    End Function

    Private Function HeaderPass() As Boolean
        ' Without Limits every file passes. Otherwise a file fails only when its box lies wholly
        ' outside the limits on some axis: limits X 0..100 and file X 150..200 fail because 150 >
        ' 100, while boxes that merely touch still pass.
        If _LimAct = True Then
            Dim RecZip As Boolean = True
            If _MaxEas < _LimExt.MinPoint.X Then
                RecZip = False
            ElseIf _MinEas > _LimExt.MaxPoint.X Then
                RecZip = False
            ElseIf _MaxNor < _LimExt.MinPoint.Y Then
                RecZip = False
            ElseIf _MinNor > _LimExt.MaxPoint.Y Then
                RecZip = False
            ElseIf _MaxElv < _LimExt.MinPoint.Z Then
                RecZip = False
            ElseIf _MinElv > _LimExt.MaxPoint.Z Then
                RecZip = False
            End If
            Return RecZip
        Else
            Return True
        End If
    End Function

    Private Sub UpdateExtents(ByVal AddRec As CloudSupport.CloudPoint)
        Dim AddOkp As Boolean = True
        ' With Limits active, only points that SupExtExtents3d.Encloses accepts widen the bounds;
        ' callers still store the other points, so the bounds can be tighter than the stored
        ' cloud.
        If _LimAct = True Then
            AddOkp = SupExtExtents3d.Encloses(_LimExt, New Point3d(AddRec.X, AddRec.Y, AddRec.Z), False)
        End If
        If AddOkp = True Then
            ' Each axis widens independently: after the points (1, 5, 0) and (3, 2, 4), the bounds
            ' are X 1..3, Y 2..5 and Z 0..4.
            _MinNor = System.Math.Min(_MinNor, AddRec.Y)
            _MaxNor = System.Math.Max(_MaxNor, AddRec.Y)
            _MinEas = System.Math.Min(_MinEas, AddRec.X)
            _MaxEas = System.Math.Max(_MaxEas, AddRec.X)
            _MinElv = System.Math.Min(_MinElv, AddRec.Z)
            _MaxElv = System.Math.Max(_MaxElv, AddRec.Z)
        End If
    End Sub

    ''#End Region

End Class
