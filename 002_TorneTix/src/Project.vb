' Works out, stores and converts coordinate system names for drawings and data files inside the
' CAD host. Initialize loads a system table once from an XML file beside the application. From it,
' Initialize builds alias/EPSG lookup tables and category labels. Many lookups call Initialize
' first, but Systems, GetPrjString and TransformFile read SysTbl directly and rely on an earlier
' call. DwgCodeGet reads the drawing's system name from a host variable or from the xrecord that
' DwgCodeSet writes. FromLatLon, ToLatLon and the Transform methods look up each system's
' projection string, pass the pair to Proj4CSharp and scale elevations by ElevationScale.
' FindProjection and EvaluatePrjString infer a name from file headers, sidecar files and
' projection text, and the Tile methods convert between degrees and map-tile numbers at a zoom
' level.
Imports System.IO
Imports System.Collections.Generic

Imports DotNetSupp

Imports Proj4CSharp

Imports laszip.net

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Module Project

  ''' <summary>
  ''' Holds one coordinate system's details. DisplayDescription reads AutCod, EpsCod, DesStr, UniVal
  ''' and SysRef, ElevationScale reads UniVal, and Systems keeps a record only when PriGrp and
  ''' SecGrp are both set.
  ''' </summary>
  Public Structure PrjDatRec
    Public PriGrp As String
    Public SecGrp As String
    Public EpsCod As Integer
    Public AutCod As String
    Public DesStr As String
    Public GeoMin As Point3d
    Public GeoMax As Point3d
    Public CrdMin As Point3d
    Public CrdMax As Point3d
    Public SysRef As String
    Public SysAdj As String
    Public SysTyp As String
    Public UniVal As Integer
    Public ValRes As Boolean
  End Structure

  ''' <summary>
  ''' A tile column/row pair at one zoom level, produced by TileNumbers and consumed by TileExtents.
  ''' </summary>
  Public Structure RowColItem
    Public RowVal As Integer
    Public ColVal As Integer
  End Structure

  ''' <summary>
  ''' Inclusive tile window built by TileWindow; each count is max minus min plus one, and TotCnt is
  ''' RowCnt times ColCnt.
  ''' </summary>
  Public Structure RowColWind
    Public RowMin As Integer
    Public ColMin As Integer
    Public RowMax As Integer
    Public ColMax As Integer
    Public RowCnt As Integer
    Public ColCnt As Integer
    Public TotCnt As Integer
  End Structure

  '************************************************************************************************

  Public Const GeoSys As String = "LL84"

  ''' <summary>
  ''' Column indexes in SysTbl for the alias, the EPSG number and the projection string. Initialize
  ''' sets them, and they hold no valid index until it has run.
  ''' </summary>
  Private NamCol As Integer
  Private NumCol As Integer
  Private PrjCol As Integer

  '************************************************************************************************
  Private KeyDic As New Dictionary(Of String, String)
  ''' <summary>
  ''' Maps an EPSG number to an alias, filled once by InitEpsgDict; when several aliases share a
  ''' number, the first one seen is kept.
  ''' </summary>
  Private EpgDic As New Dictionary(Of Integer, String)
  ''' <summary>
  ''' Set only at the end of Initialize, after every table below has been built, so later calls skip
  ''' the load.
  ''' </summary>
  Private RefIni As Boolean = False
  ''' <summary>
  ''' Alias-to-EPSG rows, one per SysTbl row that has a valid alias and a positive EPSG number;
  ''' FindEpsgFromAlias queries this table.
  ''' </summary>
  Private NamTbl As New DataTable
  ''' <summary>
  ''' The same pairs keyed the other way round; FindAliasFromEpsg and InitEpsgDict read from here.
  ''' </summary>
  Private NumTbl As New DataTable

  ''' <summary>
  ''' Maps an alias to its category label, which is "Pri, Sec", Pri alone or empty; the first row
  ''' for an alias wins.
  ''' </summary>
  Private CatDic As New SortedDictionary(Of String, String)
  ''' <summary>
  ''' Category labels gathered from every SysTbl row; Categories returns this list.
  ''' </summary>
  Private CatLst As New List(Of String)

  ''' <summary>
  ''' Replaced in Initialize by the SysRec table from the loaded DataSet; before that it is an empty
  ''' table with no columns.
  ''' </summary>
  Private SysTbl As New DataTable

  '************************************************************************************************
  Public Function Categories() As List(Of String)

    Dim CatOut As New List(Of String)

    Project.Initialize()

    ' CatOut becomes the shared CatLst itself, so the sort below reorders the module's own list
    ' and every caller receives the same instance.
    CatOut = CatLst
    CatOut.Sort()

    Return CatOut

  End Function
  '************************************************************************************************
  Public Function DisplayDescription(ByVal SysDet As PrjDatRec) As String

    Dim RetStr As String = ""
    Dim EpsVal, AutNam As String

    ' The number is turned into text so that both parts of the bracket prefix go through the same
    ' IsValid test. For example, alias X with number 2000 gives "[X/2000] ".
    EpsVal = CType(SysDet.EpsCod, String)
    AutNam = SysDet.AutCod

    If IsValid(AutNam) AndAlso IsValid(EpsVal) Then
      RetStr = RetStr + "[" + AutNam + "/" + EpsVal + "] "
    ElseIf IsValid(AutNam) Then
      RetStr = RetStr + "[" + AutNam + "] "
    End If

    RetStr = RetStr + SysDet.DesStr
    ' The unit name from UniVal is always appended, and the reference system follows after " / "
    ' only when it is valid.
    RetStr = RetStr + " " + SupExtUnits.UnitName(SysDet.UniVal)

    If IsValid(SysDet.SysRef) Then
      RetStr = RetStr + " / " + SysDet.SysRef
    End If

    ' Collapses a doubled unit word when the description already ends with the unit name; for
    ' example, "... Foot" plus " Foot" becomes "... Foot".
    RetStr = RetStr.Replace("Foot Foot", "Foot")
    RetStr = RetStr.Replace("Meter Meter", "Meter")

    Return RetStr

  End Function
  '************************************************************************************************
  ' mimics Autolisp variable value:
  '   (getvar "cgeocs")
  '   (setvar "cgeocs" "ll83")
  Public Function DwgCodeGet() As String

    ' Stays empty when the host is none of the three products tested below.
    Dim RetStr As String = ""

    ' determine if this function was called in the context of AutoCAD
    If ProductType(ActEdt()) = ProductEnum.AutoCAD Then
      Try
        ' If CGEOCS cannot be read or is empty, the name falls back to the xrecord that DwgCodeSet writes.
        RetStr = Application.GetSystemVariable("CGEOCS").ToString()
        If RetStr = "" Then RetStr = EvaluateDwgXrecord()
      Catch excGen As Exception
        RetStr = EvaluateDwgXrecord()
      End Try

    ElseIf ProductType(ActEdt()) = ProductEnum.BricsCAD Then
      ' For this product the name comes only from the drawing xrecord.
      RetStr = EvaluateDwgXrecord()

    ElseIf ProductType(ActEdt()) = ProductEnum.IntelliCAD Then
      RetStr = EvaluateDwgXrecord()
      ' For this product, on version 11.1 or later, a valid xrecord name is copied into CGEOCS so
      ' that the host variable matches the stored name.
      If VersionNum(ActEdt()) >= 11.1 And IsValid(RetStr) Then
        Application.SetSystemVariable("CGEOCS", RetStr)
      End If

    End If

    Return RetStr

  End Function

  ''' <summary>
  ''' Stores the name in the drawing as a two-item xrecord: the "7.0" format marker, then the name.
  ''' EvaluateDwgXrecord reads it back, and CGEOCS is not written here.
  ''' </summary>
  Public Function DwgCodeSet(ByVal SysNam As String) As Boolean

    Dim RetBol As Boolean = False

    Using Bufr As New ResultBuffer
      Bufr.Add(New TypedValue(1000, "7.0"))
      Bufr.Add(New TypedValue(1000, SysNam))
      XRecordSet(ActDbs, "MapWorks", "ProjCode", Bufr)
    End Using

    ' The result is True whenever XRecordSet returns without throwing.
    RetBol = True

    Return RetBol

  End Function
  '************************************************************************************************
  Public Function FindAliasFromEpsg(ByVal SysNum As Integer) As String

    Dim AutCod As String = ""

    Initialize()

    ' The EPSG number is matched against the text form of the column value.
    Dim ChkRow As DataRow() = NumTbl.Select("EpsCod = '" + SysNum.ToString + "'")

    ' Exactly one match is required; no match and several matches both return an empty string.
    If ChkRow.Length = 1 Then
      AutCod = CType(ChkRow(0)("AutCod"), String)
    End If

    Return AutCod

  End Function
  '************************************************************************************************
  Public Function FindCategory(ByVal SysNam As String) As String

    Dim CatNam As String = ""

    Initialize()

    ' Initialize normally fills CatDic, so this fill only runs while the dictionary is still
    ' empty.
    If CatDic.Count = 0 Then

      Dim SysNam1, AlsVal, PriVal, SecVal As String

      For I = 0 To SysTbl.Rows.Count - 1

        SysNam1 = ""
        AlsVal = CType(SysTbl.Rows(I)(NamCol), String)
        PriVal = CType(SysTbl.Rows(I)("PriGrp"), String)
        SecVal = CType(SysTbl.Rows(I)("SecGrp"), String)

        If IsValid(PriVal) AndAlso IsValid(SecVal) Then
          AlsVal = PriVal + ", " + SecVal
        ElseIf IsValid(PriVal) Then
          AlsVal = PriVal
        End If

        CatDic.Add(AlsVal, SysNam1)

      Next

    End If

    ' Looks up by the given name; a name that is not present returns an empty string.
    If Not CatDic.TryGetValue(SysNam, CatNam) Then
      CatNam = ""
    End If

    Return CatNam

  End Function
  '************************************************************************************************
  Public Function FindEpsgFromAlias(ByVal SysNam As String) As Integer

    ' returns the system number given the system name
    Dim SysNum As Integer = 0

    ' An invalid name skips the table entirely and returns 0.
    If IsValid(SysNam) Then

      Initialize()

      Dim ChkRow As DataRow() = NamTbl.Select("AutCod = '" + SysNam + "'")

      ' Exactly one matching row is required; otherwise the result stays 0.
      If ChkRow.Length = 1 Then
        SysNum = CType(ChkRow(0)("EpsCod"), Integer)
      End If

    End If

    Return SysNum

  End Function
  '************************************************************************************************
  Public Function FindProjection(ByVal FilNam As String) As String

    ' hack to get around the fact that ESRI does not include triplet for spatial reference
    ' if the horizontal datum is erroneously entered as "NAD_1983" instead of "D_North_America_1983"
    ' as an xml file converted from acusoft modeler to secas survey can have this erroneous text
    ' pulled a test file from the Wisconsin DOT site
    ' http://www.dot.state.wi.us/projects/dlendhcup.htm

    ' this routine should incorporate the entire "GetInfo" routine and encapsulate
    ' the task of obtaining an ESRI code from a file

    Dim PrjNam As String = ""

    ' The extension picks the source of the name: fixed names for the elevation and geographic
    ' formats, header records for point clouds, the grid importer for TIFF, and sidecar files for
    ' everything else.
    Select Case Path.GetExtension(FilNam.ToUpper)
      Case ".DT0", ".DT1"
        PrjNam = "LL83"

      Case ".KML", ".KMZ", ".GPX", ".OSM"
        PrjNam = GeoSys

      Case ".LAS", ".LAZ"

        ' list of projection info stores in various vlr tags
        Dim VlrDic As Dictionary(Of Integer, Byte())
        Dim LasZip As laszip.net.LASzip

        ' open the file for reading
        LasZip = New laszip.net.LASzip

        LasZip.open_reader(FilNam, True)

        VlrDic = New Dictionary(Of Integer, Byte())

        ' Keeps the first record for each record id that has data; later records with the same id,
        ' and records without data, are ignored.
        For I = 0 To LasZip.header.vlrs.Count - 1

          Dim TmpVlr As laszip.net.laszip_vlr

          TmpVlr = LasZip.header.vlrs(I)

          If Not (TmpVlr.data Is Nothing) Then
            If Not VlrDic.ContainsKey(CType(TmpVlr.record_id, Integer)) Then
              VlrDic.Add(CType(TmpVlr.record_id, Integer), TmpVlr.data)
            End If
          End If

        Next

        ' The reader is closed before any record is parsed, so nothing below depends on the open
        ' file.
        LasZip.close_reader()
        LasZip = Nothing

        ' first try standard World File (those with header.geo_keys)
        If VlrDic.Count > 0 Then

          Dim PrjStr As String = ""

          ' Records are tried in a fixed priority: 34737 as text, then 2112 as text, then the
          ' 34735 integer list. Only the first one present is used, so a text record that matches
          ' nothing does not fall back to the next.
          If VlrDic.ContainsKey(34737) Then
            PrjStr = System.Text.Encoding.ASCII.GetString(VlrDic(34737))
            PrjNam = EvaluatePrjString(PrjStr)

          ElseIf VlrDic.ContainsKey(2112) Then
            PrjStr = System.Text.Encoding.ASCII.GetString(VlrDic(2112))
            PrjNam = EvaluatePrjString(PrjStr)

          ElseIf VlrDic.ContainsKey(34735) Then

            ' EpgDic has to be filled before the number found below can be mapped to an alias.
            Call InitEpsgDict()
            Dim SrcLst As List(Of Integer)

            SrcLst = GenByteArray.ToIntList(VlrDic(34735))
            Dim SrcInx As Integer
            ' The value three entries after the first 3072 in the list is taken as an EPSG number.
            ' A number missing from EpgDic leaves the name empty.
            SrcInx = SrcLst.IndexOf(3072)

            If SrcInx > -1 AndAlso SrcInx < SrcLst.Count() Then
              Dim EpsCod As Integer = SrcLst(SrcInx + 3)
              If (EpgDic.ContainsKey(EpsCod)) Then
                PrjNam = EpgDic(EpsCod)
              End If
            End If

          End If

        End If

      Case ".TIF"

        Dim MsWTif As New GridFile

        ' GridFile imports the TIFF and reports its projection code; whatever it reports becomes
        ' the name.
        MsWTif.Import(FilNam, True)
        PrjNam = MsWTif.ProjectCode

        MsWTif = Nothing

      Case Else
        Dim FilLst As New List(Of String)

        ' A file ending in W001001.ADF is checked only against prj.adf in its own folder. Other
        ' files try, in order, name.prj, name.xml, name_meta.xml, name_meta.prj and the full name
        ' plus .xml; for example, d\a.shp tries d\a.prj first.
        If FilNam.ToUpper.EndsWith("W001001.ADF") Then
          FilLst.Add(Path.GetDirectoryName(FilNam) + "\prj.adf")
        Else
          FilLst.Add(Path.ChangeExtension(FilNam, ".prj"))
          FilLst.Add(Path.ChangeExtension(FilNam, ".xml"))
          FilLst.Add(Path.GetDirectoryName(FilNam) + "\" + Path.GetFileNameWithoutExtension(FilNam) + "_meta.xml")
          FilLst.Add(Path.GetDirectoryName(FilNam) + "\" + Path.GetFileNameWithoutExtension(FilNam) + "_meta.prj")
          FilLst.Add(FilNam + ".xml")
        End If

        ' The first candidate that exists and yields a valid name ends the loop. A file that
        ' exists but yields nothing lets the later candidates run.
        For Each ChkFil In FilLst
          If System.IO.File.Exists(ChkFil) Then

            Select Case Path.GetExtension(ChkFil).ToUpper

              Case ".ADF"
                ' this is the world only file
                Dim AdfVal As New Dictionary(Of String, String)

                Using MyFil As New StreamReader(ChkFil, System.Text.Encoding.Default)
                  ' Each line is trimmed, upper-cased and cleaned by BlankSpecial and StripDouble,
                  ' then split on spaces. Only two-field lines become key/value pairs, and a
                  ' repeated key makes Add throw.
                  Do While MyFil.Peek >= 0
                    Dim StrVal As String = MyFil.ReadLine.Trim.ToUpper
                    StrVal = BlankSpecial(StrVal)
                    StrVal = StripDouble(StrVal)
                    Dim FldLst As List(Of String) = StrVal.Trim.Split(" ").ToList
                    If FldLst.Count = 2 Then
                      AdfVal.Add(FldLst(0), FldLst(1))
                    End If
                  Loop
                  MyFil.Close()
                End Using

                If AdfVal.Count > 0 Then
                  If AdfVal.ContainsKey("PROJECTION") And AdfVal.ContainsKey("DATUM") Then
                    ' GEOGRAPHIC gives LL83 for datum NAD83 and LL for any other datum.
                    If AdfVal("PROJECTION") = "GEOGRAPHIC" Then
                      PrjNam = IIf(AdfVal("DATUM") = "NAD83", "LL83", "LL")
                    ElseIf AdfVal("PROJECTION") = "STATEPLANE" Then
                      ' A STATEPLANE entry is converted only when both zone and units are present.
                      ' For example, FIPSZONE 1601, DATUM NAD83 and UNITS FEET reach StateFips as
                      ' "1601", "83" and "F", which gives "KY83-F".
                      If AdfVal.ContainsKey("FIPSZONE") And AdfVal.ContainsKey("UNITS") Then
                        ' for ESRI STATEPLANE projection and metadata may have "NAD"
                        PrjNam = StateFips(AdfVal("FIPSZONE"), AdfVal("DATUM").Replace("NAD", ""), AdfVal("UNITS").Substring(0, 1))
                      End If
                    End If
                  End If
                End If

              Case ".PRJ"
                Dim ChkVal As String

                ' The whole file is upper-cased before EvaluatePrjString sees it.
                ChkVal = File.ReadAllText(ChkFil).ToUpper

                If IsValid(ChkVal) Then
                  PrjNam = EvaluatePrjString(ChkVal)
                End If

              Case ".XML"
                ' make sure the current file isn't also an xml file
                If Path.GetExtension(FilNam.ToUpper) <> ".XML" Then
                  PrjNam = EvaluateXmlFile(ChkFil)
                End If

            End Select

            If IsValid(PrjNam) Then
              Exit For
            End If

          End If
        Next

    End Select

    Return PrjNam

  End Function
  '************************************************************************************************
  Public Function FindSystems(ByVal ChkPnt As Point3d, ByVal DwgUni As UnitsValue) As List(Of String)

    ' determines first whether the point selected is within the extents of the systems
    ' defined in the dictionary and then only checks those with the same unit code
    ' this routine will list systems which could either be projected or grid

    Dim RetVal As New List(Of String)

    Project.Initialize()

    ' The progress bar advances once per row, whether or not the row matches.
    ProgressInit(ActEdt, "Evaluating:", Project.SysTbl.Rows.Count)

    For Each ChkRow As DataRow In Project.SysTbl.Rows
      If Not IsDBNull(ChkRow("UniVal")) Then
        ' Only rows whose unit code equals the drawing unit value are compared; a row with no unit
        ' code is skipped.
        If ChkRow("UniVal") = CType(CType(DwgUni, Integer), Long) Then
          ' ensure there are actually valid geographic extents for the system
          If Not IsDBNull(ChkRow("EasMin")) AndAlso
            Not IsDBNull(ChkRow("NorMin")) AndAlso
            Not IsDBNull(ChkRow("EasMax")) AndAlso
            Not IsDBNull(ChkRow("NorMax")) Then
            ' A flat box at zero height is built from the four extent columns. Rows missing any of
            ' the four columns were already skipped above.
            Dim MinPnt As New Point3d(CType(ChkRow("EasMin"), Double),
                           CType(ChkRow("NorMin"), Double), 0.0)
            Dim MaxPnt As New Point3d(CType(ChkRow("EasMax"), Double),
                           CType(ChkRow("NorMax"), Double), 0.0)
            Dim GeoExt As New Extents3d(MinPnt, MaxPnt)
            If SupExtExtents3d.Encloses(GeoExt, ChkPnt, True) Then
              ' Each alias is added only once, and the list is sorted before it is returned.
              If Not RetVal.Contains(CType(ChkRow("AutCod"), String)) Then
                RetVal.Add(CType(ChkRow("AutCod"), String))
              End If
            End If
          End If
        End If
      End If
      ProgressBump(ActEdt)
    Next
    ProgressStop(ActEdt)

    RetVal.Sort()

    Return RetVal

  End Function

  Public Function FromLatLon(ByVal GeoPnt As Point3d, Optional ByVal NumDec As Integer = -1) As Point3d

    '  WGS_1984/Geographic_Coordinate_System/Angular_Unit/Degree/0.0174532925199433
    '  D_WGS_1984/Prime_Meridian/Greenwich/0.0/Datum/WGS_1984/0.0/Spheroid/WGS_1984/6378137.0/298.257223563

    Dim OutPnt As Point3d = GeoPnt
    Dim DwgStr As String

    Initialize()

    DwgStr = DwgCodeGet()

    ' When the drawing has no system, or already uses GeoSys, nothing is projected: the point is
    ' returned as given, rounded if NumDec asks for it.
    If IsValid(DwgStr) AndAlso DwgStr <> GeoSys Then

      ' Both lookups take the first row, so LL84 and the drawing's alias must each exist in
      ' SysTbl, or indexing with (0) throws.
      Dim GeoInf As DataRow() = SysTbl.Select("AutCod = 'LL84'")
      Dim FilInf As DataRow() = SysTbl.Select("AutCod = '" + DwgStr + "'")

      Dim GeoPrj, DwgPrj As String

      GeoPrj = CType(GeoInf(0)(PrjCol), String)
      DwgPrj = CType(FilInf(0)(PrjCol), String)

      ' If either projection string is empty, the point keeps its input value.
      If IsValid(GeoPrj) AndAlso IsValid(DwgPrj) Then

        Dim ElvSca As Double

        Dim geoProj As IProjection
        Dim utmProj As IProjection

        Dim X(0) As Double
        Dim Y(0) As Double
        Dim Z(0) As Double

        Dim EasVal, NorVal, ElvVal As Double

        geoProj = Proj4CSharp.Proj4CSharp.ProjectionFactory(GeoPrj)
        utmProj = Proj4CSharp.Proj4CSharp.ProjectionFactory(DwgPrj)

        ' Proj4CSharp takes geographic input in radians, so longitude and latitude are converted
        ' first; Z stays 0 for the transform.
        X(0) = GeoPnt.X * Proj4CSharp.Proj4CSharp.DEG_TO_RAD
        Y(0) = GeoPnt.Y * Proj4CSharp.Proj4CSharp.DEG_TO_RAD

        ' Transform overwrites X and Y in place with coordinates in the drawing's system.
        geoProj.Transform(utmProj, 1, 1, X, Y, Z)

        NorVal = Y(0)
        EasVal = X(0)

        ' Elevation is not transformed; it is multiplied by the ratio between the GeoSys and
        ' drawing unit codes from ElevationScale.
        ElvSca = ElevationScale(GeoSys, DwgStr)
        ElvVal = GeoPnt.Z * ElvSca

        OutPnt = New Point3d(EasVal, NorVal, ElvVal)

      End If

    Else
      OutPnt = GeoPnt
    End If

    ' Only X and Y are rounded. For example, NumDec 2 turns 500123.4567 into 500123.46 while Z
    ' keeps full precision.
    If NumDec > -1 Then
      OutPnt = New Point3d(Math.Round(OutPnt.X, NumDec),
                           Math.Round(OutPnt.Y, NumDec),
                           OutPnt.Z)
    End If

    Return OutPnt

  End Function

  Public Function FromLatLon(ByVal GeoPts As List(Of Point3d), Optional ByVal NumDec As Integer = -1) As List(Of Point3d)

    '  WGS_1984/Geographic_Coordinate_System/Angular_Unit/Degree/0.0174532925199433
    '  D_WGS_1984/Prime_Meridian/Greenwich/0.0/Datum/WGS_1984/0.0/Spheroid/WGS_1984/6378137.0/298.257223563

    Dim PrjPts As New List(Of Point3d)
    Dim DwgStr As String

    Initialize()

    DwgStr = DwgCodeGet()

    If IsValid(DwgStr) AndAlso DwgStr <> GeoSys Then

      ' Both aliases must exist in SysTbl, or indexing with (0) throws.
      Dim GeoInf As DataRow() = SysTbl.Select("AutCod = 'LL84'")
      Dim FilInf As DataRow() = SysTbl.Select("AutCod = '" + DwgStr + "'")

      Dim GeoPrj, DwgPrj As String

      GeoPrj = CType(GeoInf(0)(PrjCol), String)
      DwgPrj = CType(FilInf(0)(PrjCol), String)

      ' Unlike the single-point overload, this one returns an empty list, not the input points,
      ' when either projection string is empty.
      If IsValid(GeoPrj) AndAlso IsValid(DwgPrj) Then

        Dim ElvSca As Double

        Dim geoProj As IProjection
        Dim utmProj As IProjection

        Dim X(GeoPts.Count - 1) As Double
        Dim Y(GeoPts.Count - 1) As Double
        Dim Z(GeoPts.Count - 1) As Double

        Dim EasVal, NorVal, ElvVal As Double

        geoProj = Proj4CSharp.Proj4CSharp.ProjectionFactory(GeoPrj)
        utmProj = Proj4CSharp.Proj4CSharp.ProjectionFactory(DwgPrj)

        For I = 0 To GeoPts.Count - 1
          X(I) = GeoPts(I).X * Proj4CSharp.Proj4CSharp.DEG_TO_RAD
          Y(I) = GeoPts(I).Y * Proj4CSharp.Proj4CSharp.DEG_TO_RAD
        Next

        ' One Transform call converts every point; the count passed must equal the array lengths
        ' set from GeoPts.
        geoProj.Transform(utmProj, GeoPts.Count, 1, X, Y, Z)

        ElvSca = ElevationScale(GeoSys, DwgStr)

        For I = 0 To GeoPts.Count - 1
          NorVal = Y(I)
          EasVal = X(I)
          ElvVal = GeoPts(I).Z * ElvSca
          ' Rounding here uses RoundTo rather than Math.Round, and Z is never rounded.
          If NumDec > -1 Then
            NorVal = RoundTo(NorVal, NumDec)
            EasVal = RoundTo(EasVal, NumDec)

          End If
          PrjPts.Add(New Point3d(EasVal, NorVal, ElvVal))
        Next

      End If

    Else
      ' In the unprojected case the points are copied into a new list rather than returned as the
      ' same instance.
      PrjPts.AddRange(GeoPts.ToArray)
    End If

    Return PrjPts

  End Function
  '************************************************************************************************
  Public Function IsProjected(ByVal SysNam As String) As Boolean

    ' determines whether the keyword provided designates the coordinates as projected
    Dim PrjNam As Boolean = False

    Initialize()

    Dim ChkRow As DataRow() = SysTbl.Select("AutCod = '" + SysNam + "'")

    If ChkRow.Length = 1 Then
      ' Only SysTyp "P" counts as projected; zero or several matching rows give False.
      PrjNam = IIf(ChkRow(0)("SysTyp") = "P", True, False)
    End If

    Return PrjNam

  End Function
  '************************************************************************************************
  Public Function SelectSystem(Optional OldVal As String = "") As String

    Dim SysNam As String = ""

    Using MyDlg As New ComSysSelect
      ' PasVal carries the old name into the dialog and the chosen name back out; whatever text it
      ' holds when the dialog closes is returned.
      MyDlg.PasVal.Text = OldVal
      Application.ShowModalDialog(MyDlg)
      SysNam = MyDlg.PasVal.Text
    End Using

    Return SysNam

  End Function
  '************************************************************************************************
  Public Function Systems(ByVal CatNam As String) As List(Of PrjDatRec)

    Dim RetLst As New List(Of PrjDatRec)
    ' CatNam holds "Pri, Sec" or Pri alone. A category with only a primary part is matched
    ' against an empty SecGrp.
    Dim KeyVal As String = CatNam.Replace(", ", "|")
    Dim SepLst As List(Of String) = KeyVal.Split("|").ToList
    Dim PriCol, SecCol As Integer

    ' SysTbl is read without calling Initialize. Before Initialize has run, the table has no rows
    ' and the result is an empty list.
    PriCol = SysTbl.Columns.IndexOf("PriGrp")
    SecCol = SysTbl.Columns.IndexOf("SecGrp")

    For I = 0 To SysTbl.Rows.Count - 1
      Dim ChkRow As DataRow = SysTbl.Rows(I)
      ' For example, "A, B" is matched as PriGrp A and SecGrp B, while "A" alone needs an empty
      ' SecGrp.
      If ChkRow(PriCol).Equals(SepLst(0)) AndAlso ChkRow(SecCol).Equals(If(SepLst.Count > 1, SepLst(1), "")) Then
        Dim EpsVal As String
        EpsVal = CType(ChkRow(NamCol), String)
        ' Each matching row is expanded through SystemDetails by alias; records whose PriGrp or
        ' SecGrp came back as Nothing are left out.
        Dim SysRec As PrjDatRec = SystemDetails(EpsVal)
        If (Not IsNothing(SysRec.PriGrp)) AndAlso (Not IsNothing(SysRec.SecGrp)) Then
          RetLst.Add(SysRec)
        End If
      End If
    Next

    Return RetLst

  End Function
  '************************************************************************************************
  Public Function SystemAssigned() As Boolean

    Dim RetVal As Boolean = False

    Using MyTrs As Transaction = ActDbs.TransactionManager.StartTransaction
      ' DwgCodeGet runs inside a transaction that is committed right after, and the result is True
      ' when it returns a valid name.
      RetVal = IsValid(DwgCodeGet)
      MyTrs.Commit()
    End Using

    Return RetVal

  End Function
  '************************************************************************************************
  Public Function ToLatLon(ByVal WldPnt As Point3d, Optional PrcElv As Boolean = False) As Point3d

    ' PrcElv applies only when real true elevation is important (google earth will complain)

    '  WGS_1984/Geographic_Coordinate_System/Angular_Unit/Degree/0.0174532925199433
    '  D_WGS_1984/Prime_Meridian/Greenwich/0.0/Datum/WGS_1984/0.0/Spheroid/WGS_1984/6378137.0/298.257223563

    Dim LatLon As Point3d = New Point3d
    Dim DwgStr As String

    Initialize()

    DwgStr = DwgCodeGet()

    ' Without a drawing system, or when that system is GeoSys, the input point is returned
    ' unchanged.
    If IsValid(DwgStr) AndAlso DwgStr <> GeoSys Then

      Dim GeoInf As DataRow() = SysTbl.Select("AutCod = 'LL84'")
      Dim FilInf As DataRow() = SysTbl.Select("AutCod = '" + DwgStr + "'")

      Dim GeoPrj, DwgPrj As String

      ' Here the source is the drawing's projection string and the target is LL84's, the reverse
      ' of FromLatLon, even though the variable names follow that method.
      GeoPrj = CType(FilInf(0)(PrjCol), String)
      DwgPrj = CType(GeoInf(0)(PrjCol), String)

      ' If either projection string is empty, the result stays the zero point created above rather
      ' than the input.
      If IsValid(GeoPrj) AndAlso IsValid(DwgPrj) Then

        Dim UtmScl As Double

        Dim geoProj As IProjection
        Dim utmProj As IProjection

        Dim X(0) As Double
        Dim Y(0) As Double
        Dim Z(0) As Double

        Dim LatVal, LonVal As Double

        ' Drawing coordinates go in unchanged with Z set to 0; the output comes back in radians
        ' and is converted to degrees below.
        X(0) = WldPnt.X
        Y(0) = WldPnt.Y
        Z(0) = 0

        geoProj = Proj4CSharp.Proj4CSharp.ProjectionFactory(GeoPrj)
        utmProj = Proj4CSharp.Proj4CSharp.ProjectionFactory(DwgPrj)

        geoProj.Transform(utmProj, 1, 1, X, Y, Z)

        X(0) = X(0) * Proj4CSharp.Proj4CSharp.RAD_TO_DEG
        Y(0) = Y(0) * Proj4CSharp.Proj4CSharp.RAD_TO_DEG

        LonVal = X(0)
        LatVal = Y(0)

        ' The result's Z is whatever Transform left in Z(0) from a zero input; the real elevation
        ' replaces it only when PrcElv is set.
        LatLon = New Point3d(LonVal, LatVal, Z(0))

        If PrcElv Then
          ' The scale runs from the drawing's units to GeoSys units and multiplies the drawing Z.
          UtmScl = ElevationScale(DwgStr, GeoSys)
          SupExtPoint3d.SetElevAbsolute(LatLon, WldPnt.Z * UtmScl)
        End If

      End If

    Else
      LatLon = WldPnt
    End If

    Return LatLon

  End Function

  Public Function ToLatLon(ByVal WldPts As List(Of Point3d), Optional PrcElv As Boolean = False) As List(Of Point3d)

    ' PrcElv applies only when real true elevation is important (google earth will complain)

    '  WGS_1984/Geographic_Coordinate_System/Angular_Unit/Degree/0.0174532925199433
    '  D_WGS_1984/Prime_Meridian/Greenwich/0.0/Datum/WGS_1984/0.0/Spheroid/WGS_1984/6378137.0/298.257223563

    Dim LatLon As New List(Of Point3d)
    Dim DwgStr As String

    Initialize()

    DwgStr = DwgCodeGet()

    If IsValid(DwgStr) AndAlso DwgStr <> GeoSys Then

      Dim GeoInf As DataRow() = SysTbl.Select("AutCod = 'LL84'")
      Dim FilInf As DataRow() = SysTbl.Select("AutCod = '" + DwgStr + "'")

      Dim GeoPrj, DwgPrj As String

      GeoPrj = CType(FilInf(0)(PrjCol), String)
      DwgPrj = CType(GeoInf(0)(PrjCol), String)

      ' When either projection string is empty, this overload returns an empty list, not the
      ' input.
      If IsValid(GeoPrj) AndAlso IsValid(DwgPrj) Then

        Dim UtmScl As Double

        Dim geoProj As IProjection
        Dim utmProj As IProjection

        Dim X(WldPts.Count - 1) As Double
        Dim Y(WldPts.Count - 1) As Double
        Dim Z(WldPts.Count - 1) As Double

        For I = 0 To WldPts.Count - 1
          X(I) = WldPts(I).X
          Y(I) = WldPts(I).Y
        Next

        geoProj = Proj4CSharp.Proj4CSharp.ProjectionFactory(GeoPrj)
        utmProj = Proj4CSharp.Proj4CSharp.ProjectionFactory(DwgPrj)

        geoProj.Transform(utmProj, WldPts.Count, 1, X, Y, Z)

        UtmScl = ElevationScale(DwgStr, GeoSys)

        For I = 0 To WldPts.Count - 1

          X(I) = X(I) * Proj4CSharp.Proj4CSharp.RAD_TO_DEG
          Y(I) = Y(I) * Proj4CSharp.Proj4CSharp.RAD_TO_DEG

          ' Without PrcElv, each Z is the value Transform produced from a zero input, not the
          ' source elevation.
          If PrcElv Then
            Z(I) = WldPts(I).Z * UtmScl
          End If

          LatLon.Add(New Point3d(X(I), Y(I), Z(I)))

        Next

      End If

    Else
      ' In the unprojected case the points are copied into a new list.
      LatLon.AddRange(WldPts.ToArray)
    End If

    Return LatLon

  End Function
  '************************************************************************************************
  Public Function TransformExtents(ByVal SrcNam As String,
                                   ByVal TarNam As String,
                                   ByVal PrjExt As Autodesk.AutoCAD.DatabaseServices.Extents3d) As Autodesk.AutoCAD.DatabaseServices.Extents3d

    ' as opposed to TransformPoints, this one is 3D dependent

    Dim OutExt As New Autodesk.AutoCAD.DatabaseServices.Extents3d

    ' Only the min and max corners are transformed, and the output box spans those two results;
    ' the other six corners of the input box are not considered.
    OutExt.AddPoint(TransformPoint(SrcNam, TarNam, PrjExt.MinPoint))
    OutExt.AddPoint(TransformPoint(SrcNam, TarNam, PrjExt.MaxPoint))

    Return OutExt

  End Function

  Public Sub TransformFile(ByVal SrcNam As String, ByVal TarNam As String, ByVal FilNam As String)

    ' the file must contain three doubles: longitude, latitude, and elevation

    ' determine first that the file to transform actually exists
    ' note that the source and target coordinate systems must be valid

    If File.Exists(FilNam) Then

      Dim SrcRow As DataRow()
      Dim TarRow As DataRow()

      Dim GeoSrc As String
      Dim GeoTar As String

      Dim X(0) As Double
      Dim Y(0) As Double
      Dim Z(0) As Double

      ' SysTbl is used without calling Initialize, so it must already be loaded, and both aliases
      ' must exist, or indexing with (0) throws.
      SrcRow = SysTbl.Select("AutCod = '" + SrcNam + "'")
      TarRow = SysTbl.Select("AutCod = '" + TarNam + "'")

      GeoSrc = CType(SrcRow(0)(PrjCol), String)
      GeoTar = CType(TarRow(0)(PrjCol), String)

      If IsValid(GeoSrc) AndAlso
         IsValid(GeoTar) Then

        Dim ElvScl As Double
        Dim OutFil As String
        Dim InpPrj As IProjection
        Dim OutPrj As IProjection

        ' Output goes to a temporary file first and is copied over the input only after the whole
        ' input has been read.
        OutFil = Path.GetTempFileName

        ElvScl = Project.ElevationScale(SrcNam, TarNam)

        InpPrj = Proj4CSharp.Proj4CSharp.ProjectionFactory(GeoSrc)
        OutPrj = Proj4CSharp.Proj4CSharp.ProjectionFactory(GeoTar)

        Using FilInp As New BinaryReader(File.Open(FilNam, FileMode.Open, FileAccess.Read))
          Using FilOut As New BinaryWriter(File.Open(OutFil, FileMode.Create))
            ' Records are consecutive triples of doubles, 24 bytes each; a length that is not a
            ' multiple of 24 makes ReadDouble throw on the last partial record.
            Do While FilInp.BaseStream.Position < FilInp.BaseStream.Length

              Dim LonVal, LatVal, ElvVal As Double

              LonVal = FilInp.ReadDouble
              LatVal = FilInp.ReadDouble
              ElvVal = FilInp.ReadDouble

              ' Geographic input goes from degrees to radians, and geographic output comes back to
              ' degrees below; projected values pass through as they are.
              X(0) = IIf(InpPrj.IsLatLong, LonVal * Proj4CSharp.Proj4CSharp.DEG_TO_RAD, LonVal)
              Y(0) = IIf(InpPrj.IsLatLong, LatVal * Proj4CSharp.Proj4CSharp.DEG_TO_RAD, LatVal)
              Z(0) = ElvVal

              InpPrj.Transform(OutPrj, 1, 1, X, Y, Z)

              If OutPrj.IsLatLong Then
                X(0) = X(0) * Proj4CSharp.Proj4CSharp.RAD_TO_DEG
                Y(0) = Y(0) * Proj4CSharp.Proj4CSharp.RAD_TO_DEG
              End If

              ' Z goes through Transform and is then multiplied by the unit ratio between the two
              ' systems.
              Z(0) = Z(0) * ElvScl

              FilOut.Write(X(0))
              FilOut.Write(Y(0))
              FilOut.Write(Z(0))

            Loop
            FilOut.Close()
          End Using
          FilInp.Close()
        End Using

        ' The temporary file overwrites the original and is then deleted, so the caller's path
        ' ends up holding the transformed triples.
        File.Copy(OutFil, FilNam, True)
        File.Delete(OutFil)

      End If

    End If

  End Sub
  '************************************************************************************************
  Public Function TransformPoint(ByVal SrcNam As String, ByVal TarNam As String, ByVal PrjPnt As Point3d) As Point3d

    Dim OutPnt As Point3d = New Point3d

    ' Equal aliases return the point unchanged without touching the tables; the comparison is
    ' ordinal and case-sensitive.
    If Not SrcNam.Equals(TarNam) Then

      Initialize()

      Dim ElvScl As Double

      Dim SrcRow As DataRow()
      Dim TarRow As DataRow()

      Dim GeoSrc As String
      Dim GeoTar As String

      Dim X(0) As Double
      Dim Y(0) As Double
      Dim Z(0) As Double

      SrcRow = SysTbl.Select("AutCod = '" + SrcNam + "'")
      TarRow = SysTbl.Select("AutCod = '" + TarNam + "'")

      ' Both aliases must exist in SysTbl, or indexing with (0) throws.
      GeoSrc = CType(SrcRow(0)(PrjCol), String)
      GeoTar = CType(TarRow(0)(PrjCol), String)

      ElvScl = Project.ElevationScale(SrcNam, TarNam)

      ' If either projection string is empty, the result is the zero point, not the input.
      If IsValid(GeoSrc) AndAlso
         IsValid(GeoTar) Then

        Dim trgPrj As IProjection
        Dim srcPrj As IProjection

        srcPrj = Proj4CSharp.Proj4CSharp.ProjectionFactory(GeoSrc)
        trgPrj = Proj4CSharp.Proj4CSharp.ProjectionFactory(GeoTar)

        X(0) = IIf(srcPrj.IsLatLong, PrjPnt.X * Proj4CSharp.Proj4CSharp.DEG_TO_RAD, PrjPnt.X)
        Y(0) = IIf(srcPrj.IsLatLong, PrjPnt.Y * Proj4CSharp.Proj4CSharp.DEG_TO_RAD, PrjPnt.Y)
        ' Z is zeroed for the transform; the output Z is the input Z times ElvScl, so 100 with a
        ' scale of 0.5 gives 50.
        Z(0) = 0

        srcPrj.Transform(trgPrj, 1, 1, X, Y, Z)

        If trgPrj.IsLatLong Then
          X(0) = X(0) * Proj4CSharp.Proj4CSharp.RAD_TO_DEG
          Y(0) = Y(0) * Proj4CSharp.Proj4CSharp.RAD_TO_DEG
        End If

        OutPnt = New Point3d(X(0), Y(0), PrjPnt.Z * ElvScl)

      End If

    Else
      OutPnt = PrjPnt
    End If

    Return OutPnt

  End Function

  Public Function TransformPoints(ByVal SrcNam As String, ByVal TarNam As String, ByVal PrjPts As List(Of Point3d)) As List(Of Point3d)

    ' as opposed to TransformExtents, this one is 2D dependent

    Dim OutPts As New List(Of Point3d)

    ' Equal aliases return the very list instance that was passed in, not a copy.
    If Not SrcNam.Equals(TarNam) Then

      Initialize()

      Dim ElvScl As Double

      Dim SrcRow As DataRow()
      Dim TarRow As DataRow()

      Dim GeoSrc As String
      Dim GeoTar As String

      Dim X(PrjPts.Count - 1) As Double
      Dim Y(PrjPts.Count - 1) As Double
      Dim Z(PrjPts.Count - 1) As Double

      SrcRow = SysTbl.Select("AutCod = '" + SrcNam + "'")
      TarRow = SysTbl.Select("AutCod = '" + TarNam + "'")

      GeoSrc = CType(SrcRow(0)(PrjCol), String)
      GeoTar = CType(TarRow(0)(PrjCol), String)

      ElvScl = Project.ElevationScale(SrcNam, TarNam)

      ' If either projection string is empty, the result is an empty list.
      If IsValid(GeoSrc) AndAlso
         IsValid(GeoTar) Then

        Dim geoProj As IProjection
        Dim utmProj As IProjection

        geoProj = Proj4CSharp.Proj4CSharp.ProjectionFactory(GeoSrc)
        utmProj = Proj4CSharp.Proj4CSharp.ProjectionFactory(GeoTar)

        For I = 0 To PrjPts.Count - 1
          X(I) = IIf(geoProj.IsLatLong, PrjPts(I).X * Proj4CSharp.Proj4CSharp.DEG_TO_RAD, PrjPts(I).X)
          Y(I) = IIf(geoProj.IsLatLong, PrjPts(I).Y * Proj4CSharp.Proj4CSharp.DEG_TO_RAD, PrjPts(I).Y)
          ' Unlike TransformPoint, each Z goes through Transform and is then multiplied by ElvScl.
          Z(I) = PrjPts(I).Z
        Next

        geoProj.Transform(utmProj, PrjPts.Count, 1, X, Y, Z)

        If utmProj.IsLatLong Then
          For I = 0 To PrjPts.Count - 1
            X(I) = X(I) * Proj4CSharp.Proj4CSharp.RAD_TO_DEG
            Y(I) = Y(I) * Proj4CSharp.Proj4CSharp.RAD_TO_DEG
          Next
        End If

        For I = 0 To PrjPts.Count - 1
          OutPts.Add(New Point3d(X(I), Y(I), Z(I) * ElvScl))
        Next

      End If

    Else
      OutPts = PrjPts
    End If

    Return OutPts

  End Function

  Public Function WktInfo(ByVal SysNam As String) As String

    Dim StrVal As String = ""

    Initialize()

    Dim ChkRow As DataRow() = SysTbl.Select("AutCod = '" + SysNam + "'")

    ' The first matching row's WktStr is returned; no match gives an empty string.
    If ChkRow.Length > 0 Then
      StrVal = CType(ChkRow(0)("WktStr"), String)
    End If

    Return StrVal

  End Function

  Public Function XmlInfo(ByVal SysNam As String) As String

    ' Returns an empty string whatever name is given.
    Return ""

  End Function

  '************************************************************************************************
  Private Sub InitEpsgDict()

    Dim EpsCod As Integer
    Dim AutCod As String

    ' initializes the internal EPSG dictionary which links
    ' the EPSG numbers to MapWorks names
    If EpgDic.Count = 0 Then
      Call Initialize()
      ' Only numbers not yet present are added, so for an EPSG number shared by several aliases,
      ' the first in NumTbl order wins.
      For Each ChkRow As DataRow In NumTbl.Rows
        EpsCod = CType(ChkRow("EpsCod"), Integer)
        AutCod = CType(ChkRow("AutCod"), String)
        If Not EpgDic.ContainsKey(EpsCod) Then
          EpgDic.Add(EpsCod, AutCod)
        End If
      Next
    End If

  End Sub
  '************************************************************************************************
  Public Function EvaluatePrjString(ByVal PrjStr As String) As String

    ' provide the string of the source file and let the intense fuzzy logic
    ' seek the most probably projection

    If Diagnostics.Debugger.IsAttached Then
      File.WriteAllText("D:\TEMP\OUT.PRJ", PrjStr)
    End If

    Dim PrjNam As String = ""
    ' EpsCod first serves as the start index for the EPSG scan, and later holds each parsed EPSG
    ' number while keys are scored.
    Dim EpsCod As Integer = 1
    Dim EpsLst As New List(Of Integer)

    ' A string mentioning WGS_1984 without a PROJCS maps to GeoSys before the EPSG and keyword
    ' tests run.
    If PrjStr.Contains("WGS_1984") AndAlso Not PrjStr.ToUpper.Contains("PROJCS") Then

      ' this is the standard GCS for LatLon usage
      PrjNam = GeoSys

    Else

      ' the string may now contain coordinate system information
      ' which will extract the EPSG code for the ESRI coordinate
      ' system

      Do While EpsCod > 0
        ' For example, `AUTHORITY["EPSG","4326"]]` yields the text from EPSG up to just before the
        ' closing quote, `EPSG","4326`. Removing quotes and splitting on commas gives
        ' {"EPSG","4326"}, and 4326 joins EpsLst.
        EpsCod = PrjStr.IndexOf("EPSG", EpsCod)
        If EpsCod > -1 Then
          ' AXIS["Lat",NORTH],AXIS["Long",EAST],AUTHORITY["EPSG","4326"]]
          ' AUTHORITY["EPSG","4267"]],PROJECTION
          Dim FulAut As String
          Dim EpsOne As Integer
          Dim EpsQry As List(Of String)
          EpsOne = PrjStr.IndexOf("]", EpsCod)
          FulAut = PrjStr.Substring(EpsCod, EpsOne - EpsCod - 1)
          EpsQry = FulAut.Replace("""", "").Split(",").ToList
          If EpsQry(0) = "EPSG" And EpsQry.Count = 2 Then
            GenInteger.CheckAdd(EpsLst, ToInteger(EpsQry(1)))
          End If
          ' Searching resumes after the closing bracket; the loop ends when no further "EPSG" is
          ' found.
          EpsCod = EpsOne + 1
        Else
          Exit Do
        End If
      Loop

      ' Null characters become spaces. Only the leading name part is then kept: the text before
      ' "|", the PROJCS name up to GEOGCS[, or the text before a later PROJCS[.
      Dim FulNam As String = PrjStr.ToUpper.Replace(vbNullChar, " ").Trim()
      If FulNam.Contains("|") Then
        FulNam = FulNam.Substring(0, FulNam.IndexOf("|"))
      ElseIf FulNam.StartsWith("PROJCS[") And FulNam.Contains("GEOGCS[") Then
        FulNam = FulNam.Substring(0, FulNam.IndexOf("GEOGCS["))
        FulNam = FulNam.Replace("PROJCS[", "")
      ElseIf FulNam.Contains("PROJCS[") Then
        FulNam = FulNam.Substring(0, FulNam.IndexOf("PROJCS["))
      End If

      FulNam = FulNam.Replace("NAD_1983", "NAD83").Replace("NAD_1927", "NAD27")

      ' Punctuation turns into spaces so that the text splits into words. For example,
      ' PROJCS["NAD_1983_UTM_Zone_15N",GEOGCS[... reduces to "NAD83 UTM ZONE 15N".
      FulNam = FulNam.Replace(vbCrLf, " ").Replace(vbLf, " ").Replace("_", " ").Replace(":", " ")
      FulNam = FulNam.Replace("""", "").Replace("/", "").Replace(",", " ").Replace("|", " ")
      FulNam = FulNam.Replace("[", " ").Replace("]", " ").Replace("+", " ").Replace("-", " ")
      FulNam = FulNam.Replace("(", " ").Replace(")", " ").Replace("METERS", "METER")

      FulNam = StripDouble(FulNam.Replace(vbCrLf, "").Replace(vbTab, "")).Trim()

      ' A single-digit zone followed by a space becomes a ZONE-n word, so "ZONE 5 " becomes
      ' "ZONE-5 ". "ZONE 15 " is left alone because the character after the 1 is not a space.
      For CodItr = 1 To 9
        ' the zone code need NOT be padded with zeroes
        FulNam = FulNam.Replace("ZONE " + CType(CodItr, String) + " ", "ZONE-" + CType(CodItr, String) + " ")
      Next

      Dim SrcLst, ImpLst As List(Of String)

      SrcLst = FulNam.Trim.Split(" ").ToList

      ' This prefix takes the fourth word, the zone, through Numbers; the "UTM83 " prefix takes
      ' the second word instead.
      If FulNam.StartsWith("NAD83 UTM ZONE ") Then
        PrjNam = "UTM83-" + Numbers(SrcLst(3))
      ElseIf FulNam.StartsWith("UTM83 ") Then
        PrjNam = "UTM83-" + Numbers(SrcLst(1))
      Else
        ' handle the others
        SrcLst = RemoveDups(SrcLst)
        ' A key word listed in ImpLst costs a point when the key has it but the source text does
        ' not.
        ImpLst = New List(Of String) From {"CSRS"}

        ' The keyword table is loaded once from Projections.dat beside the application. Each value
        ' is an underscore-separated word list, and each key is the name returned on a match.
        If KeyDic.Count = 0 Then
          Dim PrjFil As String = My.Application.Info.DirectoryPath + "\Projections.dat"
          Call ReadCsvFile(KeyDic, PrjFil, True)
        End If

        If KeyDic.Count > 0 Then

          Dim MtcCnt, TotCnt As Integer
          Dim KeyVal, KeySng As String
          Dim KeyLst As List(Of String)

          MtcCnt = 0

          ' these empty items could occur if the name starts with "Coordinate_System:UTM_ZONE..."
          If SrcLst.Contains("COMPD") Then SrcLst.Remove("COMPD")
          If SrcLst.Contains("CS") Then SrcLst.Remove("CS")

          For Each KeyPar In KeyDic

            TotCnt = 0
            KeyVal = KeyPar.Value
            KeyLst = KeyVal.Split("_").ToList

            ' A combined NSRS word is split into two words, each scored on its own against the
            ' source.
            If KeyLst.Contains("NSRS2007") Then
              KeyLst.Remove("NSRS2007")
              KeyLst.Add("NSRS")
              KeyLst.Add("2007")
            End If

            If KeyLst.Contains("NSRS2011") Then
              KeyLst.Remove("NSRS2011")
              KeyLst.Add("NSRS")
              KeyLst.Add("2011")
            End If

            ' Scoring: an EPSG-n word adds 3 when n was found in the text. A source word adds 2,
            ' or 3 when it is a state name or a ZONE- word. For example, NAD83_ZONE-5_WISCONSIN
            ' against the words NAD83, ZONE-5 and WISCONSIN scores 2 + 3 + 3 = 8.
            For Each KeySng In KeyLst
              If EpsLst.Count > 0 AndAlso KeySng.StartsWith("EPSG-") Then
                EpsCod = ToInteger(KeySng.Substring(5))
                If EpsLst.Contains(EpsCod) Then
                  TotCnt = TotCnt + 3
                End If
              ElseIf SrcLst.Contains(KeySng) Then

                If StateCode.ContainsKey(KeySng) Then
                  TotCnt = TotCnt + 2
                Else
                  TotCnt = TotCnt + 1
                End If

                If KeySng.StartsWith("ZONE-") Then
                  TotCnt = TotCnt + 2
                Else
                  TotCnt = TotCnt + 1
                End If

              End If
              If ImpLst.Contains(KeySng) And (Not SrcLst.Contains(KeySng)) Then
                TotCnt = TotCnt - 1
              End If
            Next KeySng

            ' Only a strictly higher score replaces the current best, so ties keep the earlier
            ' key, and a key must score above 0 to be chosen at all.
            If TotCnt > MtcCnt Then
              PrjNam = KeyPar.Key.Trim()
              MtcCnt = TotCnt
            End If

          Next KeyPar

        End If
      End If

    End If

    Return PrjNam

  End Function
  '************************************************************************************************
  Private Function EvaluateDwgXrecord() As String

    Dim PrjNam As String = ""

    ' TransPush and TransPop bracket the xrecord read.
    TransPush(ActEdt)

    Using MyBufr As ResultBuffer = XRecordGet(ActDbs, "MapWorks", "ProjCode")
      If Not MyBufr Is Nothing Then
        ' Two formats are told apart by the first item: "2.0A" holds an EPSG number mapped through
        ' FindAliasFromEpsg, and "7.0" holds the name itself. Any other marker, or no xrecord at
        ' all, gives an empty string.
        If MyBufr.AsArray()(0).Value.ToString = "2.0A" Then
          Dim EpsCod As Integer = MyBufr.AsArray()(1).Value
          PrjNam = FindAliasFromEpsg(EpsCod)
        ElseIf MyBufr.AsArray()(0).Value.ToString = "7.0" Then
          PrjNam = MyBufr.AsArray()(1).Value
        End If
      End If
    End Using

    TransPop(ActEdt)

    Return PrjNam

  End Function
  '************************************************************************************************
  Private Function EvaluateXmlFile(ByVal ChkFil As String) As String

    Dim EpsCod As String = ""

    ' the xml file could be a esri xml file "Survey Systems" for example or usgs xml file
    ' "Spatial Reference Information", the first MUST have a <IdentCode> element
    ' and the other MUST have UTMZONE AND DATUM

    ' this task is made quite complex because there are two formats for North American Datum 1983
    ' "D_North_America_1983" from acusoft modeler

    Dim xmlMtd As New Xml.XmlDocument

    ' forces any validating readers encountering Document Type Declarations to disable processing
    xmlMtd.XmlResolver = Nothing
    ' open the XML by calling the Load method of XMLDocument.
    xmlMtd.Load(ChkFil)
    xmlMtd.Normalize()

    ' Three layouts are recognized from the root's inner XML: one with an identCode whose code
    ' attribute is an EPSG number, domain-tagged metadata, and anything carrying an "EPSG::"
    ' marker.
    If xmlMtd.DocumentElement.InnerXml.StartsWith("<Esri>") Then
      Dim TmpMtd As Xml.XmlElement = CType(xmlMtd.SelectSingleNode("metadata/refSysInfo/RefSystem/refSysID/identCode"), Xml.XmlElement)
      If Not (TmpMtd Is Nothing) Then
        EpsCod = TmpMtd.GetAttribute("code")
        EpsCod = FindAliasFromEpsg(ToInteger(EpsCod))
      End If
    ElseIf xmlMtd.DocumentElement.InnerXml.ToUpper.Contains("USGS.GOV") Or xmlMtd.InnerXml.ToUpper.Contains("FGDC.GOV") Then
      ' With a DOCTYPE, the UTM zone and the horizontal datum are read. Only a datum containing
      ' the word 1983 yields a name; for example, zone " 15 " gives "UTM83-15".
      If Not xmlMtd.DocumentType Is Nothing Then
        Dim UtmInf, HorInf As Xml.XmlElement
        Dim HorLst As List(Of String)
        Dim ZonStr, HorVal As String
        UtmInf = CType(xmlMtd.SelectSingleNode("metadata/spref/horizsys/planar/gridsys/utm/utmzone"), Xml.XmlElement)
        HorInf = CType(xmlMtd.SelectSingleNode("metadata/spref/horizsys/geodetic/horizdn"), Xml.XmlElement)
        If Not UtmInf Is Nothing AndAlso Not HorInf Is Nothing Then
          ZonStr = UtmInf.InnerText
          HorVal = HorInf.InnerText
          HorLst = HorVal.Split(" ").ToList
          HorLst = Trimmed(HorLst)
          If HorLst.Contains("1983") Then
            EpsCod = "UTM83-" + CType(ToInteger(ZonStr.Trim), String)
          End If
        End If
      Else
        ' the mapworks output for this metadata file writes the full projection string
        Dim PrjInf As Xml.XmlElement
        ' Without a DOCTYPE, the full projection text in MapProjectionDefinition goes through
        ' EvaluatePrjString.
        PrjInf = CType(xmlMtd.SelectSingleNode("Metadata/MapProjectionDefinition"), Xml.XmlElement)
        If Not PrjInf Is Nothing AndAlso IsValid(PrjInf.InnerText) Then
          EpsCod = EvaluatePrjString(PrjInf.InnerText)
        End If
      End If
    Else
      Dim EpsVal As String = xmlMtd.DocumentElement.InnerXml.ToString.ToUpper()
      If EpsVal.Contains("EPSG::") Then
        ' extract all ESPG codes from the string and then pick them off
        Dim EpsIni, EpsOne As Integer
        Dim EpsStr As String

        EpsIni = EpsVal.IndexOf("EPSG::")

        If EpsIni > -1 Then

          EpsOne = EpsVal.IndexOf("<", EpsIni)
          ' The digits run from after "EPSG::" up to the next "<"; for example, "EPSG::1234<"
          ' gives "1234", which is then looked up as an EPSG number.
          EpsStr = EpsVal.Substring(EpsIni + 6, EpsOne - EpsIni - 6)
          If IsValid(EpsStr) Then
            EpsCod = FindAliasFromEpsg(EpsStr)
          End If
        End If
      End If

    End If

    Return EpsCod

  End Function

  '************************************************************************************************
  Public Function ElevationScale(ByVal CodOne As String,
                                 ByVal CodTwo As String) As Double

    Dim SrcSys, TarSys As PrjDatRec
    ' Both systems are looked up through SystemDetails, and only their unit codes are used;
    ' UnitScale turns the pair into the multiplier.
    SrcSys = SystemDetails(CodOne)
    TarSys = SystemDetails(CodTwo)
    Return UnitScale(SrcSys.UniVal, TarSys.UniVal)

  End Function
  '************************************************************************************************
  Public Sub Initialize()
    ' Guarded by RefIni, so the load and table building run once per session.
    If Not RefIni Then
      Dim BegTim As Date = Now
      EchoString(ActEdt, "DS> Initializing Projection Data ... ", False)
      NamTbl.Columns.Add("AutCod", GetType([String]))
      NamTbl.Columns.Add("EpsCod", GetType(Integer))
      NumTbl.Columns.Add("EpsCod", GetType(Integer))
      NumTbl.Columns.Add("AutCod", GetType(System.String))
      Dim MyDir As String
      Dim DatSet As New DataSet
      MyDir = My.Application.Info.DirectoryPath + "\Projections"
      ' Projections.xsd and Projections.xml must be in the application folder; their SysRec table
      ' becomes SysTbl.
      DatSet.ReadXmlSchema(MyDir + ".xsd")
      DatSet.ReadXml(MyDir + ".xml")
      Project.SysTbl = DatSet.Tables("SysRec")
      Project.NamCol = SysTbl.Columns.IndexOf("AutCod")
      Project.NumCol = SysTbl.Columns.IndexOf("EpsCod")
      Project.PrjCol = SysTbl.Columns.IndexOf("PrjStr")
      For I = 0 To SysTbl.Rows.Count - 1
        Dim AlsVal As String = CType(SysTbl.Rows(I)(NamCol), String)
        Dim EpsVal As Integer = CType(SysTbl.Rows(I)(NumCol), Integer)
        ' Rows with an invalid alias, or with an EPSG number of 0 or less, stay out of both lookup
        ' tables but still feed the categories.
        If IsValid(AlsVal) And EpsVal > 0 Then
          NamTbl.Rows.Add(New Object() {AlsVal, EpsVal})
          NumTbl.Rows.Add(New Object() {EpsVal, AlsVal})
        End If
        Dim PriGrp, SecGrp, SysNam As String
        SysNam = ""
        PriGrp = CType(SysTbl.Rows(I)("PriGrp"), String)
        SecGrp = CType(SysTbl.Rows(I)("SecGrp"), String)
        ' For example, PriGrp A and SecGrp B give the label "A, B"; PriGrp A alone gives "A", and
        ' no PriGrp gives an empty label.
        If IsValid(PriGrp) AndAlso IsValid(SecGrp) Then
          SysNam = PriGrp + ", " + SecGrp
        ElseIf IsValid(PriGrp) Then
          SysNam = PriGrp
        End If
        If Not Project.CatDic.ContainsKey(AlsVal) Then
          Project.CatDic.Add(AlsVal, SysNam)
        End If
        ' Every row's label, even an empty one, is passed to CheckAdd for CatLst.
        Call GenStrings.CheckAdd(Project.CatLst, SysNam)
      Next
      EchoString(ActEdt, "DS> Initializing Projection Data ... " + (Now.Subtract(BegTim)).TotalSeconds.ToString("0.0000 Seconds"), True)
      Project.RefIni = True
    End If
  End Sub
  '************************************************************************************************
  Public Function GetPrjString(ByVal SysNam As String) As String

    Dim PrjStr As String = ""

    If IsValid(SysNam) Then
      ' SysTbl is read without calling Initialize; a valid name with no matching row makes
      ' indexing with (0) throw.
      Dim SysRow As DataRow() = SysTbl.Select("AutCod = '" + SysNam + "'")
      PrjStr = CType(SysRow(0)(PrjCol), String)
    End If

    Return PrjStr

  End Function
  '************************************************************************************************
  Public Function TileCoordinates(ByVal ColVal As Integer,
                                  ByVal RowVal As Integer,
                                  ByVal Z As Integer) As Point3d

    ' Function - returns Tile Latitude, Longitude from it's numbers and zoom
    Dim Lat_deg, Lat_rad, Long_deg As Double

    ' The inverse of TileNumbers: returns the north-west corner of the tile in degrees. For
    ' example, at zoom 1 with column 1 and row 1, Lat_rad = π − 2π·1/2 = 0, so latitude is 0 and
    ' longitude is 1/2·360 − 180 = 0.
    Lat_rad = Math.PI - (2.0# * Math.PI * GenInteger.ToDouble(RowVal)) / (Math.Pow(2, GenInteger.ToDouble(Z)))
    Lat_deg = (GenConvert.Rad2Deg(Math.Atan(Math.Sinh(Lat_rad))))
    Long_deg = (GenInteger.ToDouble(ColVal) / (Math.Pow(2, GenInteger.ToDouble(Z)))) * 360.0# - 180

    Return New Point3d(Long_deg, Lat_deg, 0)

  End Function
  '************************************************************************************************
  Public Function TileExtents(ByVal TilItm As RowColWind,
                              ByVal UseLev As Integer) As List(Of Point3d)

    ' the returned point list contains the extents of tiles starting with lower left tile
    ' through the upper right tile
    Dim GeoExt As New List(Of Point3d)

    ' Rows grow southward, so RowMax+1 is the southern edge, RowMin the northern edge and ColMax+1
    ' the eastern edge. The corners come out lower-left, upper-left, upper-right, lower-right.
    GeoExt.Add(Project.TileCoordinates(TilItm.ColMin + 0, TilItm.RowMax + 1, UseLev))
    GeoExt.Add(Project.TileCoordinates(TilItm.ColMin + 0, TilItm.RowMin + 0, UseLev))
    GeoExt.Add(Project.TileCoordinates(TilItm.ColMax + 1, TilItm.RowMin + 0, UseLev))
    GeoExt.Add(Project.TileCoordinates(TilItm.ColMax + 1, TilItm.RowMax + 1, UseLev))

    Return GeoExt

  End Function
  '************************************************************************************************
  Public Function TileExtents(ByVal RowVal As Integer,
                              ByVal ColVal As Integer,
                              ByVal UseLev As Integer) As List(Of Point3d)

    ' the returned point list contains the extents of tiles starting with lower left tile
    ' through the upper right tile
    Dim GeoExt As New List(Of Point3d)

    ' Same corner order for a single tile: row+1 is its southern edge and col+1 its eastern edge.
    GeoExt.Add(Project.TileCoordinates(ColVal + 0, RowVal + 1, UseLev))
    GeoExt.Add(Project.TileCoordinates(ColVal + 0, RowVal + 0, UseLev))
    GeoExt.Add(Project.TileCoordinates(ColVal + 1, RowVal + 0, UseLev))
    GeoExt.Add(Project.TileCoordinates(ColVal + 1, RowVal + 1, UseLev))

    Return GeoExt

  End Function
  '************************************************************************************************
  Public Function TileExtents(ByVal TilItm As RowColItem,
                              ByVal UseLev As Integer) As List(Of Point3d)
    ' Passes row then column to match the overload above.
    Return Project.TileExtents(TilItm.RowVal, TilItm.ColVal, UseLev)
  End Function
  '************************************************************************************************
  Public Function TileNumbers(ByVal LatLon As Point3d,
                              ByVal UseLev As Integer) As RowColItem

    Dim OutVal As RowColItem

    ' X is longitude and Y is latitude. At zoom 1 the point (0,0) gives column floor(180/360·2) =
    ' 1 and row floor((1 − ln(0 + 1)/π)/2·2) = 1.
    OutVal.ColVal = CInt(Math.Floor((LatLon.X + 180) / 360.0 * (2 ^ UseLev)))
    OutVal.RowVal = CInt(Math.Floor((1 - Math.Log(Math.Tan(LatLon.Y * Math.PI / 180.0) + 1 / Math.Cos(LatLon.Y * Math.PI / 180.0)) / Math.PI) / 2 * (2 ^ UseLev)))

    Return OutVal

  End Function
  '************************************************************************************************
  Public Function TileNumbers(ByVal LatDec As Double,
                              ByVal LonDec As Double,
                              ByVal UseLev As Integer) As RowColItem

    Dim OutVal As RowColItem

    ' The same formulas as above, with latitude given before longitude in the argument list.
    OutVal.ColVal = CInt(Math.Floor((LonDec + 180) / 360.0 * (2 ^ UseLev)))
    OutVal.RowVal = CInt(Math.Floor((1 - Math.Log(Math.Tan(LatDec * Math.PI / 180.0) + 1 / Math.Cos(LatDec * Math.PI / 180.0)) / Math.PI) / 2 * (2 ^ UseLev)))

    Return OutVal

  End Function
  '************************************************************************************************
  Public Function TileWindow(ByVal GeoExt As Extents3d,
                             ByVal UseLev As Integer) As RowColWind

    Dim OutVal As RowColWind

    Dim TlXVal As Integer = CInt(Math.Floor(((GeoExt.MinPoint.X + 180.0) / 360.0) * (2 ^ UseLev)))
    ' The minimum latitude is the southern edge, which gives the larger row number, so minimum and
    ' maximum are sorted out below.
    Dim TlYVal As Integer = CInt(Math.Floor((1 - Math.Log(Math.Tan(GeoExt.MinPoint.Y * Math.PI / 180.0) + 1 / Math.Cos(GeoExt.MinPoint.Y * Math.PI / 180.0)) / Math.PI) / 2.0 * (2 ^ UseLev)))
    Dim BrXVal As Integer = CInt(Math.Floor(((GeoExt.MaxPoint.X + 180.0) / 360.0) * (2 ^ UseLev)))
    Dim BrYVal As Integer = CInt(Math.Floor((1 - Math.Log(Math.Tan(GeoExt.MaxPoint.Y * Math.PI / 180.0) + 1 / Math.Cos(GeoExt.MaxPoint.Y * Math.PI / 180.0)) / Math.PI) / 2.0 * (2 ^ UseLev)))

    OutVal.ColMin = Math.Min(TlXVal, BrXVal)
    OutVal.ColMax = Math.Max(TlXVal, BrXVal)
    OutVal.RowMin = Math.Min(TlYVal, BrYVal)
    OutVal.RowMax = Math.Max(TlYVal, BrYVal)

    ' For example, columns 3 to 5 and rows 7 to 8 give ColCnt 3, RowCnt 2 and TotCnt 6.
    OutVal.ColCnt = OutVal.ColMax - OutVal.ColMin + 1
    OutVal.RowCnt = OutVal.RowMax - OutVal.RowMin + 1

    OutVal.TotCnt = OutVal.RowCnt * OutVal.ColCnt

    Return OutVal

  End Function
  '************************************************************************************************
  Private Function StateCode() As Dictionary(Of String, String)

    ' A case-insensitive state-name table; EvaluatePrjString checks it so that a matching state
    ' word earns an extra point. A new dictionary is built on every call.
    Dim StaCod As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    StaCod.Add("Alabama", "AL")
    StaCod.Add("Alaska", "AK")
    StaCod.Add("Arizona", "AZ")
    StaCod.Add("Arkansas", "AR")
    StaCod.Add("California", "CA")
    StaCod.Add("Colorado", "CO")
    StaCod.Add("Connecticut", "CT")
    StaCod.Add("Delaware", "DE")
    StaCod.Add("Florida", "FL")
    StaCod.Add("Georgia", "GA")
    StaCod.Add("Hawaii", "HI")
    StaCod.Add("Idaho", "ID")
    StaCod.Add("Illinois", "IL")
    StaCod.Add("Indiana", "IN")
    StaCod.Add("Iowa", "IA")
    StaCod.Add("Kansas", "KA")
    StaCod.Add("Kentucky", "KY")
    StaCod.Add("Louisiana", "LA")
    StaCod.Add("Maine", "ME")
    StaCod.Add("Maryland", "MD")
    StaCod.Add("Massachusetts", "MA")
    StaCod.Add("Michigan", "MI")
    StaCod.Add("Minnesota", "MN")
    StaCod.Add("Mississippi", "MS")
    StaCod.Add("Missouri", "MO")
    StaCod.Add("Montana", "MT")
    StaCod.Add("Nebraska", "??")
    StaCod.Add("Nevada", "NV")
    StaCod.Add("New Hampshire", "NH")
    StaCod.Add("New Jersey", "NJ")
    StaCod.Add("New Mexico", "NM")
    StaCod.Add("New York", "NY")
    StaCod.Add("North Carolina", "NC")
    StaCod.Add("North Dakota", "ND")
    StaCod.Add("Ohio", "OH")
    StaCod.Add("Oklahoma", "OK")
    StaCod.Add("Oregon", "OR")
    StaCod.Add("Pennsylvania", "PA")
    StaCod.Add("Rhode Island", "RI")
    StaCod.Add("South Carolina", "SC")
    StaCod.Add("South Dakota", "SD")
    StaCod.Add("Tennessee", "TN")
    StaCod.Add("Texas", "TX")
    StaCod.Add("Utah", "UT")
    StaCod.Add("Vermont", "VT")
    StaCod.Add("Virginia", "VA")
    StaCod.Add("Washington", "WA")
    StaCod.Add("West Virginia", "WV")
    StaCod.Add("Wisconsin", "WI")
    StaCod.Add("Wyoming", "WY")

    Return StaCod

  End Function
  '************************************************************************************************
  Private Function StateFips(ByVal FipVal As String, ByVal DatStr As String, ByVal UniSuf As String) As String

    ' Codes not listed return "???". Only 1601 uses the datum and unit suffix: "83" with "F" gives
    ' "KY83-F", and any other datum with "F" gives "KY-F".
    Dim FipNam As String = "???"

    Select Case FipVal
      Case "0101" : FipNam = "AL-E"
      Case "0102" : FipNam = "AL-W"
      Case "0201" : FipNam = "AZ-E"
      Case "0202" : FipNam = "AZ-C"
      Case "0203" : FipNam = "AZ-W"
      Case "0301" : FipNam = "AR-N"
      Case "0302" : FipNam = "AR-S"
      Case "0401" : FipNam = "CA-I"
      Case "0402" : FipNam = "CA-II"
      Case "0403" : FipNam = "CA-III"
      Case "0404" : FipNam = "CA-IV"
      Case "0405" : FipNam = "CA-V"
      Case "0406" : FipNam = "CA-VI"
      Case "0407" : FipNam = "CA-VII"
      Case "0501" : FipNam = "CO-N"
      Case "0502" : FipNam = "CO-C"
      Case "0503" : FipNam = "CO-S"
      Case "0600" : FipNam = "CT"
      Case "0700" : FipNam = "DE"
      Case "0901" : FipNam = "FL-E"
      Case "0902" : FipNam = "FL-W"
      Case "0903" : FipNam = "FL-N"
      Case "1001" : FipNam = "GA-E"
      Case "1002" : FipNam = "GA-W"
      Case "1101" : FipNam = "ID-E"
      Case "1102" : FipNam = "ID-C"
      Case "1103" : FipNam = "ID-W"
      Case "1201" : FipNam = "IL-E"
      Case "1202" : FipNam = "IL-W"
      Case "1301" : FipNam = "IN-E"
      Case "1302" : FipNam = "IN-W"
      Case "1401" : FipNam = "IA-N"
      Case "1402" : FipNam = "IA-S"
      Case "1501" : FipNam = "KS-N"
      Case "1502" : FipNam = "KS-S"
      Case "1600" : FipNam = "KY"
      Case "1601" : FipNam = "KY" & IIf(DatStr = "83", "83-" + UniSuf, "-" + UniSuf)
      Case "1602" : FipNam = "KY-S"
      Case "1701" : FipNam = "LA-N"
      Case "1702" : FipNam = "LA-S"
      Case "1703" : FipNam = "LA-O"
      Case "1801" : FipNam = "ME-E"
      Case "1802" : FipNam = "ME-W"
      Case "1900" : FipNam = "MD"
      Case "2001" : FipNam = "MA-M"
      Case "2002" : FipNam = "MA-I"
      Case "2101" : FipNam = "MI-E"
      Case "2102" : FipNam = "MI-C"
      Case "2103" : FipNam = "MI-W"
      Case "2111" : FipNam = "MI-N"
      Case "2112" : FipNam = "MI-C"
      Case "2113" : FipNam = "MI-S"
      Case "2201" : FipNam = "MN-N"
      Case "2202" : FipNam = "MN-C"
      Case "2203" : FipNam = "MN-S"
      Case "2301" : FipNam = "MS-E"
      Case "2302" : FipNam = "MS-W"
      Case "2401" : FipNam = "MO-E"
      Case "2402" : FipNam = "MO-C"
      Case "2403" : FipNam = "MO-W"
      Case "2500" : FipNam = "MT"
      Case "2501" : FipNam = "MT-N"
      Case "2502" : FipNam = "MT-C"
      Case "2503" : FipNam = "MT-S"
      Case "2600" : FipNam = "NE"
      Case "2601" : FipNam = "NE-N"
      Case "2602" : FipNam = "NE-S"
      Case "2701" : FipNam = "NV-E"
      Case "2702" : FipNam = "NV-C"
      Case "2703" : FipNam = "NV-W"
      Case "2800" : FipNam = "NH"
      Case "2900" : FipNam = "NJ"
      Case "3001" : FipNam = "NM-E"
      Case "3002" : FipNam = "NM-C"
      Case "3003" : FipNam = "NM-W"
      Case "3101" : FipNam = "NY-E"
      Case "3102" : FipNam = "NY-C"
      Case "3103" : FipNam = "NY-W"
      Case "3104" : FipNam = "NY-LI"
      Case "3200" : FipNam = "NC"
      Case "3301" : FipNam = "ND-N"
      Case "3302" : FipNam = "ND-S"
      Case "3400" : FipNam = "VT"
      Case "3401" : FipNam = "OH-N"
      Case "3402" : FipNam = "OH-S"
      Case "3501" : FipNam = "OK-N"
      Case "3502" : FipNam = "OK-S"
      Case "3601" : FipNam = "OR-N"
      Case "3602" : FipNam = "OR-S"
      Case "3701" : FipNam = "PA-N"
      Case "3702" : FipNam = "PA-S"
      Case "3800" : FipNam = "RI"
      Case "3900" : FipNam = "SC"
      Case "3901" : FipNam = "SC-N"
      Case "3902" : FipNam = "SC-S"
      Case "4001" : FipNam = "SD-N"
      Case "4002" : FipNam = "SD-S"
      Case "4100" : FipNam = "TN"
      Case "4201" : FipNam = "TX-N"
      Case "4202" : FipNam = "TX-N-C"
      Case "4203" : FipNam = "TX-C"
      Case "4204" : FipNam = "TX-S-C"
      Case "4205" : FipNam = "TX-S"
      Case "4301" : FipNam = "UT-N"
      Case "4302" : FipNam = "UT-C"
      Case "4303" : FipNam = "UT-S"
      Case "4400" : FipNam = "VT"
      Case "4501" : FipNam = "VA-N"
      Case "4502" : FipNam = "VA-S"
      Case "4601" : FipNam = "WA-N"
      Case "4602" : FipNam = "WA-S"
      Case "4701" : FipNam = "WV-N"
      Case "4702" : FipNam = "WV-S"
      Case "4801" : FipNam = "WI-N"
      Case "4802" : FipNam = "WI-C"
      Case "4803" : FipNam = "WI-S"
      Case "4901" : FipNam = "WY-E"
      Case "4902" : FipNam = "WY-E-C"
      Case "4903" : FipNam = "WY-W-C"
      Case "4904" : FipNam = "WY-W"
      Case "5001" : FipNam = "AK-01"
      Case "5002" : FipNam = "AK-02"
      Case "5003" : FipNam = "AK-03"
      Case "5004" : FipNam = "AK-04"
      Case "5005" : FipNam = "AK-05"
      Case "5006" : FipNam = "AK-06"
      Case "5007" : FipNam = "AK-07"
      Case "5008" : FipNam = "AK-08"
      Case "5009" : FipNam = "AK-09"
      Case "5010" : FipNam = "AK-10"
      Case "5101" : FipNam = "HI-1"
      Case "5102" : FipNam = "HI-2"
      Case "5103" : FipNam = "HI-3"
      Case "5104" : FipNam = "HI-4"
      Case "5105" : FipNam = "HI-5"

    End Select

    Return FipNam

  End Function
  '************************************************************************************************

End Module
