' Fills label text templates for curves, lines and slopes, and lays a text string out as separate
' characters around an arc. Each template function replaces tokens of the form [XX,n], where n
' from 0 to 8 sets the number of decimals. Tokens outside that range are left as typed. TextRadial
' measures each character with a temporary DBText, steps the characters around a centre point by
' width, and then rotates the whole set back by half its sweep.
Imports System.Math
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Windows
Imports DotNetSupp

Module MapCommon
    ''' <summary>
    ''' Fixed block and style names shared by the labelling code.
    ''' </summary>
    Public Const CrdBlk As String = "LabCrdBlk"
    Public Const CrvBlk As String = "LabCrvBlk"
    Public Const SlpBlk As String = "LabSlpBlk"
    Public Const TagBlk As String = "LabTagBlk"
    Public Const SlpSty As String = "MapSlpLab"
    Public Const FigSty As String = "MapFigDis"
    Public Const PerSty As String = "MapPerOfs"
    ''' <summary>
    ''' Each of the nine precision passes replaces every curve token for that precision. With a
    ''' radius of 12.3456, "[RL,2]" uses the format "0.00" and becomes "12.35".
    ''' </summary>
    Public Function CrvTplEval(ByVal CrvInf As ExtCurveX, ByVal TplStr As String) As String
        Dim NewStr As String = CType(TplStr.Clone, String)
        For DecVal As Int32 = 0 To 8
            Dim TplDec As String = DecVal.ToString
            ' The format string has n zero placeholders after the point, so a higher DecVal means
            ' more decimals.
            Dim TplFmt As String = "0." & StrDup(DecVal, "0")
            NewStr = NewStr.Replace("[AC," & TplDec & "]", CrvInf.ArcCot.ToString(TplFmt))
            NewStr = NewStr.Replace("[AL," & TplDec & "]", CrvInf.ArcLen.ToString(TplFmt))
            NewStr = NewStr.Replace("[AM," & TplDec & "]", SupExtPoint3d.ToStringXY(CrvInf.ArcMid, TplFmt))
            ' Bearing tokens go through GenFormat.FmtBearing, while the CN, EN and SN tokens give
            ' the same azimuths through FmtDmsAng.
            NewStr = NewStr.Replace("[CB," & TplDec & "]", GenFormat.FmtBearing(CrvInf.ChdAzi, DecVal, 0))
            NewStr = NewStr.Replace("[CL," & TplDec & "]", CrvInf.ChdDis.ToString(TplFmt))
            NewStr = NewStr.Replace("[CN," & TplDec & "]", GenFormat.FmtDmsAng(CrvInf.ChdAzi, DecVal))
            NewStr = NewStr.Replace("[CP," & TplDec & "]", SupExtPoint3d.ToStringXY(CrvInf.CenPnt, TplFmt))
            NewStr = NewStr.Replace("[DA," & TplDec & "]", GenFormat.FmtDmsAng(CrvInf.TotDeg, DecVal))
            NewStr = NewStr.Replace("[DC," & TplDec & "]", GenFormat.FmtDmsAng(CrvInf.DegCrv, DecVal))
            NewStr = NewStr.Replace("[EB," & TplDec & "]", GenFormat.FmtBearing(CrvInf.EndAzi, DecVal, 0))
            NewStr = NewStr.Replace("[ED," & TplDec & "]", CrvInf.ExtDis.ToString(TplFmt))
            NewStr = NewStr.Replace("[EN," & TplDec & "]", GenFormat.FmtDmsAng(CrvInf.EndAzi, DecVal))
            NewStr = NewStr.Replace("[EP," & TplDec & "]", SupExtPoint3d.ToStringXY(CrvInf.EndPnt, TplFmt))
            NewStr = NewStr.Replace("[IA," & TplDec & "]", GenFormat.FmtDmsAng(CrvInf.IntAng, DecVal))
            NewStr = NewStr.Replace("[IP," & TplDec & "]", SupExtPoint3d.ToStringXY(CrvInf.IntPnt, TplFmt))
            NewStr = NewStr.Replace("[MO," & TplDec & "]", CrvInf.MidOrd.ToString(TplFmt))
            NewStr = NewStr.Replace("[MP," & TplDec & "]", SupExtPoint3d.ToStringXY(CrvInf.ChdMid, TplFmt))
            NewStr = NewStr.Replace("[RL," & TplDec & "]", CrvInf.Radius.ToString(TplFmt))
            NewStr = NewStr.Replace("[SB," & TplDec & "]", GenFormat.FmtBearing(CrvInf.BegAzi, DecVal, 0))
            NewStr = NewStr.Replace("[SN," & TplDec & "]", GenFormat.FmtDmsAng(CrvInf.BegAzi, DecVal))
            NewStr = NewStr.Replace("[SP," & TplDec & "]", SupExtPoint3d.ToStringXY(CrvInf.BegPnt, TplFmt))
            NewStr = NewStr.Replace("[TL," & TplDec & "]", CrvInf.ArcCot.ToString(TplFmt))
        Next
        Return NewStr
    End Function
    ''' <summary>
    ''' Azimuth and horizontal distance are computed once from the two points, and then all four
    ''' line tokens are filled at each precision.
    ''' </summary>
    Public Function LinTplEval(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal TplStr As String) As String
        Dim NewStr As String = CType(TplStr.Clone, String)
        Dim HozAzi As Double = SupExtMath.Azimuth(BegPnt, EndPnt)
        Dim HozDis As Double = SupExtMath.Distance(BegPnt, EndPnt, False)
        Dim BrgSep As String = MapDefault.GenBrgSpc
        For DecVal As Int32 = 0 To 8
            Dim TplDec As String = DecVal.ToString
            Dim TplFmt As String = "0." & StrDup(DecVal, "0")
            ' Spaces in the formatted bearing are swapped for the configured separator from
            ' MapDefault.GenBrgSpc.
            NewStr = NewStr.Replace("[BR," & TplDec & "]", GenFormat.FmtBearing(HozAzi, DecVal, 0).Replace(" ", BrgSep))
            NewStr = NewStr.Replace("[NA," & TplDec & "]", GenFormat.FmtDmsAng(HozAzi, DecVal))
            NewStr = NewStr.Replace("[SA," & TplDec & "]", GenFormat.FmtDmsAng(GenMath.AzimuthSouth(HozAzi), DecVal))
            NewStr = NewStr.Replace("[HD," & TplDec & "]", HozDis.ToString(TplFmt))
        Next
        Return NewStr
    End Function
    ''' <summary>
    ''' Computes three slope measures plus three distances between the two points and substitutes
    ''' them into the template.
    ''' </summary>
    Public Function SlpTplEval(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal TplStr As String) As String
        Dim SlpDeg As Double
        Dim SlpPcn As Double
        Dim SlpRat As Double
        Dim NewStr As String = TplStr
        Dim DisGrd As Double = SupExtMath.Distance(BegPnt, EndPnt, True)
        Dim DisHoz As Double = SupExtMath.Distance(BegPnt, EndPnt, False)
        ' Keeps its sign, so [VD] is negative when the end point is lower. All other slope values
        ' are made absolute.
        Dim DisVrt As Double = EndPnt.Z - BegPnt.Z
        ' Guards against dividing by zero. A zero horizontal distance gives 0 degrees and 0
        ' percent, and a zero rise gives a ratio of 0. For a rise of 2 over 10, the values are
        ' about 11.31 degrees, 20 percent and a ratio of 5.
        SlpDeg = Abs(IIf(DisHoz > 0, GenConvert.Rad2Deg(Atan(DisVrt / DisHoz)), 0))
        SlpPcn = Abs(IIf(DisHoz > 0, DisVrt / DisHoz * 100, 0))
        SlpRat = Abs(IIf(DisVrt <> 0, Abs(DisHoz) / Abs(DisVrt), 0))
        For DecVal As Int32 = 0 To 8
            Dim TplDec As String = DecVal.ToString
            Dim TplFmt As String = "0." & StrDup(DecVal, "0")
            NewStr = NewStr.Replace("[DS," & TplDec & "]", SlpDeg.ToString(TplFmt))
            NewStr = NewStr.Replace("[PG," & TplDec & "]", SlpPcn.ToString(TplFmt))
            NewStr = NewStr.Replace("[SR," & TplDec & "]", SlpRat.ToString(TplFmt))
            NewStr = NewStr.Replace("[SD," & TplDec & "]", DisGrd.ToString(TplFmt))
            NewStr = NewStr.Replace("[HD," & TplDec & "]", DisHoz.ToString(TplFmt))
            NewStr = NewStr.Replace("[VD," & TplDec & "]", DisVrt.ToString(TplFmt))
        Next
        Return NewStr
    End Function
    ''' <summary>
    ''' Returns new DBText objects that this function does not append to any database. Their style
    ''' falls back to the current one when TxtSty is blank or not in the table.
    ''' </summary>
    Public Function TextRadial(ByVal TxtStr As String,
                               ByVal CenPnt As Point3d,
                               ByVal InsPnt As Point3d,
                               Optional ByVal TxtSty As String = "",
                               Optional ByVal TxtSiz As Double = 1.0,
                               Optional ByVal LinNum As Int32 = 1,
                               Optional ByVal RevRes As Boolean = False) As List(Of DBText)
        Dim CltCrv As New List(Of DBText)
        Dim TxtAdj As Int32 = 0
        ' Spacing factor read from MapDefault.LblCrvSpc; it scales each character's angular step
        ' in the layout loop.
        Dim DegCar As Double = Val(MapDefault.LblCrvSpc)

        Dim ChrDic As New Dictionary(Of String, Single)
        Dim ChrLst As List(Of Double)
        Dim MaxWid As Double = 0.0 : ChrLst = New List(Of Double)
        ' GetObject here needs an open transaction in the active database.
        Dim StyIdn As ObjectId = SupExtDatabase.ActDbs.Textstyle
        Dim StyRec As TextStyleTableRecord
        Dim TblIdn As ObjectId = SupExtDatabase.ActDbs.TextStyleTableId
        Dim StyTbl As TextStyleTable = CType(TblIdn.GetObject(OpenMode.ForRead), TextStyleTable)
        If GenStrings.IsValid(TxtSty) AndAlso StyTbl.Has(TxtSty) Then
            TblIdn = StyTbl.Item(TxtSty)
            StyRec = CType(TblIdn.GetObject(OpenMode.ForRead), TextStyleTableRecord)
            StyIdn = StyRec.ObjectId
        End If
        ' First pass: measures every character's width from the extents of a temporary DBText,
        ' tracking the widest for scaling.
        For CurCha As Int32 = 0 To TxtStr.Length - 1
            Dim ChrLen As Double = 0.0
            Dim CurStr As String = TxtStr.Substring(CurCha, 1)
            ' A space has no extents, so it is measured as a dash instead.
            If CurStr = " " Then CurStr = "-"
            Using ChrObj As New DBText
                ChrObj.Height = TxtSiz : ChrObj.TextStyleId = StyIdn
                ChrObj.TextString = CurStr
                Dim GeoExt As Extents3d = ChrObj.GeometricExtents
                Dim MaxPnt As Point3d = GeoExt.MaxPoint
                ChrLen = Abs(MaxPnt.X)
            End Using
            ' A character with no measurable width is treated as a quarter of the text height.
            If ChrLen = 0 Then
                ChrLen = TxtSiz * 0.25
            ElseIf ChrDic.ContainsKey(CurStr) Then
                ChrLen = ChrLen * ChrDic(CurStr)
            End If
            ChrLst.Add(ChrLen)
            MaxWid = Max(MaxWid, ChrLen)
        Next
        Dim ChrSpc As Double = 0.35 '< Constaint
        Dim LinCen As Point3d = InsPnt
        Dim DimLin As Double = SupExtMath.Distance(CenPnt, InsPnt, False)
        If LinNum = 1 Then
            LinCen = SupExtMath.PntPolar(InsPnt, SupExtMath.Azimuth(CenPnt, InsPnt), TxtSiz * ChrSpc, Double.MinValue)
            DimLin += TxtSiz * ChrSpc : TxtAdj = 0
        ElseIf LinNum = 2 Then
            LinCen = SupExtMath.PntPolar(InsPnt, SupExtMath.Azimuth(InsPnt, CenPnt), TxtSiz * ChrSpc, Double.MinValue)
            DimLin -= TxtSiz * ChrSpc * 4 : TxtAdj = 3
        End If
        Dim CrntW As Double = 0.0
        Dim TxtChr As String = ""
        Dim InsChr As New Point3d
        ' CirHtc is the angle returned for a 0.95-height step perpendicular to the radius at
        ' InsPnt. Every character's step is a share of this angle.
        Dim CirHtc As Double = SupExtMath.AngleInt(CenPnt, LinCen, SupExtMath.PntPolar(InsPnt, SupExtMath.Azimuth(CenPnt, LinCen) + 90, TxtSiz * 0.95, Double.MinValue))
        Dim NxtAzi As Double = SupExtMath.Azimuth(CenPnt, LinCen)
        Dim WidOLD As Double

        Dim IncLst As New Dictionary(Of String, Double)
        IncLst.Add(".", 0.25)
        IncLst.Add("°", 0.35)
        IncLst.Add("'", 0.35)

        For CurCha As Int32 = 0 To TxtStr.Length - 1
            ' Step is the width share times half of CirHtc. With widths 1 and 2 and CirHtc 10, the
            ' steps are 2.5 and 5.
            Dim StpRad As Double = ChrLst(CurCha) / MaxWid * CirHtc / 2
            TxtChr = TxtStr.Substring(CurCha, 1)
            ' Periods, degree marks and apostrophes get an extra angular nudge before they are
            ' placed.
            If IncLst.ContainsKey(TxtChr) Then
                WidOLD = IncLst(TxtChr)
            Else
                WidOLD = 0
            End If
            ' The nudge is added before placement and taken back afterwards, so the net advance
            ' per character stays StpRad*(DegCar+1).
            NxtAzi += StpRad * DegCar + WidOLD
            InsChr = SupExtMath.PntPolar(CenPnt, NxtAzi, DimLin, Double.MinValue)
            Dim DbtChr As New DBText
            DbtChr.SetDatabaseDefaults()
            DbtChr.Position = InsChr
            DbtChr.Rotation = SupExtMath.AngleMath(CenPnt, InsChr) + 4.7122
            DbtChr.TextString = TxtChr
            DbtChr.TextStyleId = StyIdn
            DbtChr.Height = TxtSiz
            ' Spaces still advance the angle but produce no text object.
            If DbtChr.TextString <> " " Then CltCrv.Add(DbtChr)
            NxtAzi += StpRad - WidOLD
            ' Total sweep. With steps 2.5 and 5 and DegCar 1, CrntW = 15 and StpRot = 7.5.
            CrntW += StpRad * (DegCar + 1)
        Next
        Dim StpRot As Double = CrntW * 0.5
        Dim InsLst As New List(Of DBText)
        For Each CltChr As DBText In CltCrv
            ' Every character is rotated back by half the sweep along the same radius, which
            ' centres the string on the original azimuth. Each rotation is then recomputed from
            ' the new position.
            CltChr.Position = SupExtMath.PntPolar(CenPnt, SupExtMath.Azimuth(CenPnt, CltChr.Position) - StpRot, DimLin, Double.MinValue)
            CltChr.Rotation = SupExtMath.AngleMath(CenPnt, CltChr.Position) + 4.7122
            ' Characters take their colour from the block they are inserted into.
            CltChr.ColorIndex = SupExtColor.ColorByBlock
            InsLst.Add(CltChr)
        Next
        CltCrv = InsLst
        Return CltCrv
    End Function
End Module
