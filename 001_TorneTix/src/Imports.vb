' Provides helpers for reading a BricsCAD TIN surface and for managing alignments kept as
' lightweight polylines tagged with DSMW_CENTAG extended data. The first module samples
' elevations, copies triangles (optionally with corner indices into an XY-sorted vertex list) and
' intersects a line with the surface after stretching it across the surface's elevation range. The
' Alignments module creates a tagged polyline, writes and reads its name, description and start
' station through SetInfo and GetInfo, finds alignments by name, and converts between
' station/offset and north/east coordinates. Lookups that open objects with GetObject without
' starting their own transaction, such as GetInfo and GetDictionary, rely on a transaction the
' caller has already started.
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.GraphicsInterface
Imports Teigha.Runtime
Imports Teigha.BoundaryRepresentation

Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Civil

Imports DotNetSupp
Imports System.Globalization

Public Module BcdCommonMod
    ''' <summary>
    ''' Returns the surface elevation at the point, or -32767 when GetElevationAtPoint throws a
    ''' Teigha runtime exception; any other exception type still propagates to the caller.
    ''' </summary>
    Public Function ElevationAt(TinObj As TinSurface, ChkPnt As Point3d) As Double
        ElevationAt = -32767
        Try
            ElevationAt = TinObj.GetElevationAtPoint(ChkPnt)
        Catch Ex As Teigha.Runtime.Exception
        End Try
    End Function
    ''' <summary>
    ''' Copies each surface triangle by its three corner locations in the order the surface
    ''' enumerates them, without vertex index information.
    ''' </summary>
    Public Function GetTrianglesBasic(TinObj As TinSurface) As List(Of Triangle)

        GetTrianglesBasic = New List(Of Triangle)

        For Each TinTri As TinSurfaceTriangle In TinObj.Triangles
            GetTrianglesBasic.Add(New Triangle(TinTri.Vertex1.Location, TinTri.Vertex2.Location, TinTri.Vertex3.Location, 0))
        Next

    End Function
    ''' <summary>
    ''' Builds triangles whose corner indices point into a list of vertex locations sorted by XY, so
    ''' the indices follow that sorted order and not the surface's own vertex order.
    ''' </summary>
    Public Function GetTrianglesIndexed(TinObj As TinSurface) As List(Of Triangle)

        GetTrianglesIndexed = New List(Of Triangle)

        Dim TinVtx As TinSurfaceVertex
        Dim TinPntLst As New List(Of Point3d)
        For Each TinVtx In TinObj.Vertices
            TinPntLst.Add(TinVtx.Location)
        Next
        ' The sort must order points the same way Compare3dByXY does, otherwise the BinarySearch
        ' calls below cannot locate the corners reliably.
        TinPntLst.Sort(AddressOf SupExtPoint3d.Point3dByXY)

        Dim CmpPnt As New Compare3dByXY
        Dim TriPnt1, TriPnt2, TriPnt3 As Point3d
        Dim TriNdn1, TriNdn2, TriNdn3 As Integer
        Dim TinTri As TinSurfaceTriangle
        For Each TinTri In TinObj.Triangles
            TriPnt1 = TinTri.Vertex1.Location
            TriPnt2 = TinTri.Vertex2.Location
            TriPnt3 = TinTri.Vertex3.Location
            TriNdn1 = TinPntLst.BinarySearch(TriPnt1, CmpPnt)
            TriNdn2 = TinPntLst.BinarySearch(TriPnt2, CmpPnt)
            TriNdn3 = TinPntLst.BinarySearch(TriPnt3, CmpPnt)
            ' BinarySearch returns a negative value when no element compares equal; the fallback
            ' IndexOf uses exact Point3d equality and can itself return -1, which is then stored
            ' in the triangle.
            If TriNdn1 < 0 Then TriNdn1 = TinPntLst.IndexOf(TriPnt1)
            If TriNdn2 < 0 Then TriNdn2 = TinPntLst.IndexOf(TriPnt2)
            If TriNdn3 < 0 Then TriNdn3 = TinPntLst.IndexOf(TriPnt3)
            Dim NewTri As New Triangle(TriPnt1, TriPnt2, TriPnt3, TriNdn1, TriNdn2, TriNdn3)
            GetTrianglesIndexed.Add(NewTri)
        Next

    End Function

    ''' <summary>
    ''' Returns the first point where the line through the two points crosses the surface, or
    ''' Point3d.Origin when no intersection collection comes back.
    ''' </summary>
    Public Function Intersection(TinObj As TinSurface, ByVal PriPnt As Point3d, ByVal SecPnt As Point3d) As Point3d

        Intersection = Point3d.Origin
        Dim TinExt = New GenDouble.DoublePair With {.Item1 = TinObj.GeometricExtents.MinPoint.Z, .Item2 = TinObj.GeometricExtents.MaxPoint.Z}

        Using TnsLin As New LineSegment3d(PriPnt, SecPnt)
            ' Scale factors stretch the segment so it reaches beyond the surface's elevation
            ' range, e.g. surface Z 100 to 110 and PriPnt.Z 120 give 10 / 10 * 2 = 2.
            Dim PriScl = (TinExt.Item2 - TinExt.Item1) / Math.Abs(TinExt.Item2 - PriPnt.Z) * 2
            Dim SecScl = (TinExt.Item2 - TinExt.Item1) / Math.Abs(SecPnt.Z - TinExt.Item1) * 2
            ' Scaling about SecPnt moves only the start point, then scaling about the new start
            ' point moves only the end point, so each end is pushed outward independently.
            TnsLin.ScaleBy(PriScl, SecPnt)
            PriPnt = TnsLin.StartPoint
            TnsLin.ScaleBy(SecScl, PriPnt)
            SecPnt = TnsLin.EndPoint
        End Using

        Dim RetPnt As New Point3dCollection
        ' IntersectSides is requested and only the first reported point is used.
        RetPnt = TinObj.GetIntersectionsWithLine(PriPnt, SecPnt, TinSurfaceIntersectType.IntersectSides, False)
        If RetPnt IsNot Nothing Then
            Intersection = RetPnt.Item(0)
        End If

    End Function
End Module

Public Class BcdCommonCls

End Class

''' <summary>
''' Alignments are polylines carrying DSMW_CENTAG xdata: entry 1 is a layout version ("1.0" or
''' "2.0"), entry 2 the name, followed by version-dependent description and start station.
''' </summary>
Module Alignments


    ''' <summary>
    ''' Creates a model-space polyline from the vertices and bulges (Z is dropped), tags it, then
    ''' re-reads it so derived fields such as end station, length and extents are filled.
    ''' </summary>
    Public Function CreateFromPoly(VtxLst As List(Of Vertex3d), AliNam As String, BegSta As Double, Optional PviLst As List(Of Point2d) = Nothing) As AlignInfo

        CreateFromPoly = New AlignInfo

        Using CurTrn As Transaction = ActDbs.TransactionManager.StartTransaction

            Dim ModSpc As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
            Dim HorPolLin As Polyline = New Polyline(VtxLst.Count)

            For VtxNdx As Integer = 0 To VtxLst.Count - 1
                ' Start and end widths are both zero for every segment.
                HorPolLin.AddVertexAt(VtxNdx, SupExtPoint3d.To2D(VtxLst(VtxNdx).Point), VtxLst(VtxNdx).Bulge, 0, 0)
            Next

            ModSpc.AppendEntity(HorPolLin)
            CurTrn.AddNewlyCreatedDBObject(HorPolLin, True)
            CreateFromPoly.HorOid = HorPolLin.ObjectId
            CreateFromPoly.AliNam = AliNam
            CreateFromPoly.AliDes = ""
            CreateFromPoly.BegSta = BegSta
            ' SetInfo opens HorOid for write, so the polyline has to be appended and registered
            ' with the transaction before this call.
            SetInfo(CreateFromPoly)

            ' GetInfo replaces the whole structure; ValAli is then forced True on the returned
            ' copy.
            CreateFromPoly = GetInfo(HorPolLin.ObjectId)
            CreateFromPoly.ValAli = True
            ' Without this commit the polyline and its xdata are discarded when the transaction is
            ' disposed.
            CurTrn.Commit()
        End Using

    End Function

    ''' <summary>
    ''' Maps each tagged entity's name (xdata entry 2) to its ObjectId; a repeated name makes Add
    ''' throw.
    ''' </summary>
    Public Function GetDictionary() As Dictionary(Of String, ObjectId)

        Dim SrtDic As New SortedDictionary(Of String, ObjectId)

        Dim FltLst As New List(Of TypedValue)
        FltLst.Add(New TypedValue(1001, "DSMW_CENTAG"))
        Dim SelFlt As New SelectionFilter(FltLst.ToArray)
        Dim SelRes = ActEdt.SelectAll(New SelectionFilter(FltLst.ToArray))
        ' SelectAll leaves Value as Nothing when nothing in the drawing matches the filter.
        If SelRes.Value IsNot Nothing Then
            For Each FigOid In SelRes.Value.GetObjectIds
                Dim AliXra As Short() = Nothing
                Dim AliXda As Object() = Nothing
                Dim AliEnt As Entity = FigOid.GetObject(OpenMode.ForRead)
                If SupExtEntity.XdataGet(AliEnt, "DSMW_CENTAG", AliXra, AliXda) Then
                    SrtDic.Add(CType(AliXda(2), String), FigOid)
                End If
            Next
        End If

        ' The result is rebuilt with a case-insensitive comparer, so two names that differ only in
        ' case throw on the second Add.
        GetDictionary = New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        For Each SrtKvp In SrtDic
            GetDictionary.Add(SrtKvp.Key, SrtKvp.Value)
        Next

    End Function

    ''' <summary>
    ''' Returns a default AlignInfo with ValAli False unless the id is valid, refers to a Polyline
    ''' and carries DSMW_CENTAG xdata.
    ''' </summary>
    Public Function GetInfo(AliOid As ObjectId) As AlignInfo

        GetInfo = New AlignInfo

        If AliOid.IsValid Then
            Dim TriEnt As Entity = AliOid.GetObject(OpenMode.ForRead)
            If TypeOf TriEnt Is Polyline Then
                GetInfo.AliNam = ""
                GetInfo.AliDes = ""
                GetInfo.AliSit = ""
                GetInfo.HorOid = AliOid
                Dim CenXra As Short() = Nothing
                Dim CenXda As Object() = Nothing
                If SupExtEntity.XdataGet(TriEnt, "DSMW_CENTAG", CenXra, CenXda) Then
                    Dim VdhPol As Polyline = TriEnt
                    ' Layout "1.0" has no description and keeps the start station at entry 3;
                    ' "2.0" inserts the description at entry 3 and moves the station to entry 4.
                    ' Any other version leaves the name empty and BegSta 0 but still marks the
                    ' alignment valid.
                    If CenXda(1) = "1.0" Then
                        GetInfo.AliNam = CType(CenXda(2), String)
                        GetInfo.AliDes = ""
                        GetInfo.BegSta = GenStrings.ToDouble(CenXda(3).ToString)
                    ElseIf CenXda(1) = "2.0" Then
                        GetInfo.AliNam = CType(CenXda(2), String)
                        GetInfo.AliDes = CType(CenXda(3), String)
                        GetInfo.BegSta = GenStrings.ToDouble(CenXda(4).ToString)
                    End If
                    ' End station is the start station plus the polyline length, e.g. BegSta 1000
                    ' and length 250.5 give EndSta 1250.5 and TotLen 250.5.
                    GetInfo.EndSta = GetInfo.BegSta + VdhPol.Length
                    GetInfo.NumPts = VdhPol.NumberOfVertices
                    GetInfo.BegPnt = VdhPol.StartPoint
                    GetInfo.EndPnt = VdhPol.EndPoint
                    GetInfo.ExtBox = VdhPol.GeometricExtents
                    GetInfo.HorOid = VdhPol.ObjectId
                    GetInfo.TotLen = GetInfo.EndSta - GetInfo.BegSta
                    GetInfo.ValAli = True
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Writes a LandXML file for a single alignment, with coordinates written northing first (Y
    ''' then X) to eight decimals.
    ''' </summary>
    Private Sub AlignmentWriteXml(XmlFil As String, VtxLst As List(Of Vertex3d), AliNam As String, BegSta As Double, Optional PviLst As List(Of Point2d) = Nothing)

        Using CurTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            Using XmlStm = New IO.StreamWriter(XmlFil, False, New System.Text.UTF8Encoding(False))

                'Add LandXML core information
                XmlStm.WriteLine("<?xml version=" + GenStrings.InQuotes("1.0", """") + "?>")
                XmlStm.WriteLine("<LandXML xmlns=" + GenStrings.InQuotes("http://www.landxml.org/schema/LandXML-1.2", """") +
                        " xmlns:xsi=" + GenStrings.InQuotes("http://www.w3.org/2001/XMLSchema-instance", """") +
                        " xsi:schemaLocation=" + GenStrings.InQuotes("http://www.landxml.org/schema/LandXML-1.0/LandXML-1.0.Xsd", """") +
                        " version=" + GenStrings.InQuotes("1.0", """") + " date=" + GenStrings.InQuotes("2005-03-01", """") + " time=" + GenStrings.InQuotes("15:12:52", """") +
                        " readOnly=" + GenStrings.InQuotes("false", """") + " language=" + GenStrings.InQuotes("English", """") + ">")

                'Add the Alignments to the collection
                XmlStm.WriteLine(StrDup(2, " ") + "<Alignments>")
                ' The name is XML-escaped and numbers use the invariant culture so the file is
                ' independent of regional settings.
                XmlStm.WriteLine(StrDup(4, " ") + "<Alignment name='" + System.Security.SecurityElement.Escape(AliNam) + "' staStart='" + BegSta.ToString(CultureInfo.InvariantCulture) + "' length='" + Vertex3dList.Length(VtxLst).ToString(CultureInfo.InvariantCulture) + "'>")
                XmlStm.WriteLine(StrDup(6, " ") + "<CoordGeom>")
                ' Each consecutive vertex pair forms one segment, and the bulge stored on the
                ' first vertex of the pair decides between a Line and a Curve element.
                For i As Integer = 0 To VtxLst.Count - 2
                    Dim From As Point3d = VtxLst.Item(i + 0).Point
                    Dim Onto As Point3d = VtxLst.Item(i + 1).Point
                    Dim VtxBlg = VtxLst.Item(i).Bulge
                    If VtxBlg.Equals(0.0) Then
                        XmlStm.WriteLine(StrDup(8, " ") + "<Line>")
                        XmlStm.WriteLine(StrDup(10, " ") + "<Start>" + From.Y.ToString("F8", CultureInfo.InvariantCulture) + " " + From.X.ToString("F8", CultureInfo.InvariantCulture) + "</Start>")
                        XmlStm.WriteLine(StrDup(10, " ") + "<End>" + Onto.Y.ToString("F8", CultureInfo.InvariantCulture) + " " + Onto.X.ToString("F8", CultureInfo.InvariantCulture) + "</End>")
                        XmlStm.WriteLine(StrDup(8, " ") + "</Line>")
                    Else
                        'Parse to a circular arc ...
                        Using CirArc = CircularArcBy.ChordBulge(SupExtPoint2d.To3D(SupExtPoint3d.To2D(From)), SupExtPoint2d.To3D(SupExtPoint3d.To2D(Onto)), VtxBlg, ExtCircularArc.ArcDirFromBulge(VtxBlg))
                            ' The arc is rebuilt from the flattened chord ends and the bulge, and
                            ' its direction becomes the cw or ccw rotation attribute.
                            XmlStm.WriteLine(StrDup(8, " ") + "<Curve rot='" & IIf(ExtCircularArc.Clockwise(CirArc), "cw", "ccw") & "' radius='" & CirArc.Radius.ToString(CultureInfo.InvariantCulture) & "' crvType='arc'>")
                            XmlStm.WriteLine(StrDup(10, " ") + "<Start>" + From.Y.ToString("F8", CultureInfo.InvariantCulture) + " " + From.X.ToString("F8", CultureInfo.InvariantCulture) + "</Start>")
                            XmlStm.WriteLine(StrDup(10, " ") + "<Center>" + CirArc.Center.Y.ToString("F8", CultureInfo.InvariantCulture) + " " + CirArc.Center.X.ToString("F8", CultureInfo.InvariantCulture) + "</Center>")
                            XmlStm.WriteLine(StrDup(10, " ") + "<End>" + Onto.Y.ToString("F8", CultureInfo.InvariantCulture) + " " + Onto.X.ToString("F8", CultureInfo.InvariantCulture) + "</End>")
                            XmlStm.WriteLine(StrDup(8, " ") + "</Curve>")
                        End Using
                    End If
                Next
                XmlStm.WriteLine(StrDup(6, " ") + "</CoordGeom>")

                'Add PVI list ...
                If PviLst IsNot Nothing AndAlso PviLst.Count = VtxLst.Count Then
                    ' The profile is only written when PviLst has exactly one entry per vertex,
                    ' and it sits inside the Alignment element because that element is closed
                    ' afterwards.
                    XmlStm.WriteLine(StrDup(4, " ") + "<Profile name='" + System.Security.SecurityElement.Escape(AliNam) + "'>")
                    XmlStm.WriteLine(StrDup(6, " ") + "<ProfAlign name='PVI List - " + System.Security.SecurityElement.Escape(AliNam) + "'>")
                    For Each Pvi In PviLst
                        XmlStm.WriteLine(StrDup(8, " ") + "<PVI>" + Pvi.X.ToString(CultureInfo.InvariantCulture) + " " + Pvi.Y.ToString(CultureInfo.InvariantCulture) + "</PVI>")
                    Next
                    XmlStm.WriteLine(StrDup(6, " ") + "</ProfAlign>")
                    XmlStm.WriteLine(StrDup(4, " ") + "</Profile>")
                End If

                'Create End tag for the Alignment
                XmlStm.WriteLine(StrDup(4, " ") + "</Alignment>")
                XmlStm.WriteLine(StrDup(2, " ") + "</Alignments>")

                'Create the end tag
                XmlStm.WriteLine("</LandXML>")

                XmlStm.Close()
            End Using
            CurTrn.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Holds the values GetInfo derives for one alignment; ValAli is the flag callers check, and a
    ''' default instance has it False.
    ''' </summary>
    Public Structure AlignInfo
        Public AliNam As String
        Public AliSit As String
        Public AliDes As String
        Public BegSta As Double
        Public EndSta As Double
        Public NumPts As Integer
        Public BegPnt As Point3d
        Public EndPnt As Point3d
        Public ExtBox As Extents3d
        Public TotLen As Double
        Public HorOid As ObjectId
        Public VerOid As ObjectId
        Public XtrOid As ObjectId
        Public ValAli As Boolean
    End Structure

    ''' <summary>
    ''' An unknown name yields ObjectId.Null, which GetInfo rejects through IsValid, so a default
    ''' AlignInfo comes back.
    ''' </summary>
    Public Function GetInfo(AliNam As String) As AlignInfo
        GetInfo = GetInfo(GetObjectId(AliNam))
    End Function

    ''' <summary>
    ''' Returns the name of every tagged entity, sorted; unlike GetDictionary, repeated names are
    ''' kept rather than throwing.
    ''' </summary>
    Public Function GetList() As List(Of String)

        GetList = New List(Of String)
        Dim FltLst As New List(Of TypedValue)
        FltLst.Add(New TypedValue(1001, "DSMW_CENTAG"))
        Dim SelFlt As New SelectionFilter(FltLst.ToArray)

        Dim PtrOvr = ActEdt.SelectAll(New SelectionFilter(FltLst.ToArray))
        If PtrOvr.Value IsNot Nothing Then
            For Each FigOid In PtrOvr.Value.GetObjectIds
                Dim AliXra As Short() = Nothing
                Dim AliXda As Object() = Nothing
                Dim AliEnt As Entity = FigOid.GetObject(OpenMode.ForRead)
                If SupExtEntity.XdataGet(AliEnt, "DSMW_CENTAG", AliXra, AliXda) Then
                    GetList.Add(CType(AliXda(2), String))
                End If
            Next
        End If
        GetList.Sort()

    End Function

    ''' <summary>
    ''' Only lightweight polylines are searched; names are compared case-insensitively through
    ''' ToUpper and the first match wins.
    ''' </summary>
    Public Function GetObjectId(AliNam As String) As ObjectId

        GetObjectId = ObjectId.Null
        If GenStrings.IsValid(AliNam) Then
            Dim FltLst As New List(Of TypedValue)
            FltLst.Add(New TypedValue(0, "LWPOLYLINE"))
            FltLst.Add(New TypedValue(1001, "DSMW_CENTAG"))
            Dim SelFlt As New SelectionFilter(FltLst.ToArray)
            Dim SelRes = ActEdt.SelectAll(New SelectionFilter(FltLst.ToArray))
            If SelRes.Value IsNot Nothing Then
                For Each FigOid In SelRes.Value.GetObjectIds
                    ' Each candidate goes through the full GetInfo, so the name is read with the
                    ' same version rules as everywhere else.
                    Dim AliInf = GetInfo(FigOid)
                    If AliInf.AliNam.ToUpper = AliNam.ToUpper Then
                        GetObjectId = FigOid
                        Exit For
                    End If
                Next
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns a copy that is not in the database with its elevation forced to 0; CType throws if
    ''' the id refers to something other than a Polyline.
    ''' </summary>
    Public Function GetPolyLine(AliOid As ObjectId) As Polyline

        GetPolyLine = Nothing
        If AliOid.IsValid Then
            GetPolyLine = CType(AliOid.GetObject(OpenMode.ForRead), Polyline).Clone()
            If Not GetPolyLine.Elevation.Equals(0) Then GetPolyLine.Elevation = 0
        End If

    End Function

    ''' <summary>
    ''' Station is converted to distance along the polyline by subtracting the start station, e.g.
    ''' StaVal 1120 with BegSta 1000 gives 120.
    ''' </summary>
    Public Function PointLocation(AliOid As ObjectId, StaVal As Double, OfsVal As Double, ByRef RetNor As Double, ByRef RetEas As Double) As Boolean
        'Returns the point location at a given station and offset

        'Get the Alignment information
        Dim AliInf = GetInfo(AliOid)

        'Calculate the displacement on the horizontal
        Dim SplVal = StaVal - AliInf.BegSta

        'Get the Point at the given station ...
        Dim VdhCrv As Curve = AliOid.GetObject(OpenMode.ForRead)
        Dim StaPnt = SupExtCurve.PointAtDist(VdhCrv, SplVal, True)

        'Establish a point at the required offset ...
        Dim OfsPnt As Point3d

        ' At distance 0 there is no point behind, so the direction is taken toward a point 0.05
        ' ahead and turned 90; elsewhere it points 0.05 back and is turned 270, which is the same
        ' as forward plus 90, so both branches offset to the same side.
        If SplVal.Equals(0) Then
            Dim AzmPnt = SupExtCurve.PointAtDist(VdhCrv, SplVal + 0.05, True)
            OfsPnt = SupExtMath.PntPolar(StaPnt, SupExtMath.Azimuth(StaPnt, AzmPnt) + 90, OfsVal, Double.MinValue)
        Else
            Dim AzmPnt = SupExtCurve.PointAtDist(VdhCrv, SplVal - 0.05, True)
            OfsPnt = SupExtMath.PntPolar(StaPnt, SupExtMath.Azimuth(StaPnt, AzmPnt) + 270, OfsVal, Double.MinValue)
        End If

        'Return the points
        RetNor = OfsPnt.Y
        RetEas = OfsPnt.X

        ' Always reports success; the coordinates are returned through RetNor and RetEas.
        Return True

    End Function

    ''' <summary>
    ''' Finds polylines tagged DSMW_CENREL whose 1005 handle resolves to AliOid and maps each one's
    ''' 1000 string to its id; if several 1000 entries exist the last wins, and a repeated tag
    ''' throws on Add.
    ''' </summary>
    Public Function RelatedFigures(ByVal AliOid As ObjectId) As Dictionary(Of String, ObjectId)

        RelatedFigures = New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)

        Dim FltLst As New List(Of TypedValue)
        FltLst.Add(New TypedValue(0, "POLYLINE,LWPOLYLINE"))
        FltLst.Add(New TypedValue(1001, "DSMW_CENREL"))
        Dim SelFlt As New SelectionFilter(FltLst.ToArray)
        Dim PtrOvr = ActEdt.SelectAll(SelFlt)
        If PtrOvr.Status = PromptStatus.OK Then

            For Each FigOid As ObjectId In PtrOvr.Value.GetObjectIds

                Dim FigTag As String = ""
                Dim VdhOid As ObjectId = ObjectId.Null

                Dim DwgFig As Entity = FigOid.GetObject(OpenMode.ForRead)

                Dim ResBuf = DwgFig.GetXDataForApplication("DSMW_CENREL")
                For Each TypVal As TypedValue In ResBuf
                    If TypVal.TypeCode = 1000 Then
                        FigTag = CType(TypVal.Value, String)
                    ElseIf TypVal.TypeCode = 1005 Then
                        Dim TmpOid = SupExtObjectId.ObjMix2Oid(TypVal.Value)
                        If TmpOid.Equals(AliOid) Then
                            VdhOid = FigOid
                        End If
                    End If
                Next

                ' Figures without a tag string or without a handle matching AliOid are skipped.
                If GenStrings.IsValid(FigTag) AndAlso VdhOid.IsValid Then RelatedFigures.Add(FigTag, VdhOid)

                DwgFig.Dispose()
            Next

        End If

    End Function

    Public Function SelectAlignment() As AlignInfo
        'Allow the user to select an Alignment ...

        SelectAlignment = New AlignInfo

        'Define an entity selection criteria ...
        Dim SelOpt = New PromptEntityOptions(vbLf + "DS> Select Alignment: ")
        SelOpt.SetRejectMessage(vbLf + "DS> Selection Error !")
        ' The exact-match flag limits picking to lightweight Polyline entities; a pick without
        ' DSMW_CENTAG xdata still returns, but with ValAli False.
        SelOpt.AddAllowedClass(GetType(Polyline), True)

        'Select the entity as required ...
        Dim SelRes As PromptEntityResult = ActEdt.GetEntity(SelOpt)
        If SelRes.Status = PromptStatus.OK Then

            Dim AliOid As ObjectId = SelRes.ObjectId

            Using CurTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                SelectAlignment = GetInfo(AliOid)
                EchoString(ActEdt, "DS> Alignment: " + SelectAlignment.AliNam + " (" + SelectAlignment.BegSta.ToString("0.00") + " > " + SelectAlignment.EndSta.ToString("0.00") + ")", True)
            End Using

        End If

    End Function

    ''' <summary>
    ''' Interactive selection restricted to tagged lightweight polylines; a cancelled prompt leaves
    ''' Value empty and the list empty.
    ''' </summary>
    Public Function SelectAlignments() As List(Of ObjectId)

        'Create the return variable
        SelectAlignments = New List(Of ObjectId)

        'Define the type filter ...
        Dim FltLst As New List(Of TypedValue)
        FltLst.Add(New TypedValue(0, "LWPOLYLINE"))
        FltLst.Add(New TypedValue(1001, "DSMW_CENTAG"))
        Dim SelFlt As New SelectionFilter(FltLst.ToArray)

        Dim PtrOvr = ActEdt.GetSelection(New SelectionFilter(FltLst.ToArray))
        If PtrOvr.Value IsNot Nothing Then SelectAlignments.AddRange(PtrOvr.Value.GetObjectIds)

    End Function

    ''' <summary>
    ''' Always writes the version "2.0" layout, e.g. name CL1, empty description and BegSta 1000
    ''' become DSMW_CENTAG, 2.0, CL1, (empty), 1000. The polyline must already be in the database
    ''' and a transaction must be open.
    ''' </summary>
    Public Sub SetInfo(AliInf As AlignInfo)

        ' Add the Alignment name information to the Entity ...
        Dim XrdTyp(4) As Short
        Dim XrdVal(4) As String

        XrdTyp(0) = 1001
        XrdVal(0) = "DSMW_CENTAG"
        XrdTyp(1) = 1000
        XrdVal(1) = "2.0"
        XrdTyp(2) = 1000
        XrdVal(2) = AliInf.AliNam
        XrdTyp(3) = 1000
        XrdVal(3) = AliInf.AliDes
        XrdTyp(4) = 1000
        XrdVal(4) = AliInf.BegSta.ToString

        'Write the XDATA to the polyline
        Dim VdhPol As Polyline = AliInf.HorOid.GetObject(OpenMode.ForWrite)
        SupExtEntity.XdataSet(VdhPol, XrdTyp, XrdVal)

    End Sub

    ''' <summary>
    ''' Returns the default station format, so every alignment id gives the same result.
    ''' </summary>
    Public Function StationFormat(AliOid As ObjectId) As String
        StationFormat = MapDefault.AliStaFmt
    End Function

    Function StationOffset(AliOid As ObjectId, ChkNor As Double, ChkEas As Double, ByRef RetSta As Double, ByRef RetOfs As Double) As Boolean

        StationOffset = False

        'Initialise the variables
        RetSta = 0
        RetOfs = 0

        ' These later assignments are the ones that hold; on failure RetSta stays 0 and RetOfs
        ' stays NaN.
        RetSta = 0
        RetOfs = Double.NaN

        'Get the Alignment information
        Dim PntSta, PntOfs As Double
        ' Easting is X and northing is Y, with Z 0 for the projection onto the polyline.
        Dim ChkPnt = New Point3d(ChkEas, ChkNor, 0)
        If SupExtCurve.PointDistOffset(AliOid.GetObject(OpenMode.ForRead), ChkPnt, PntSta, PntOfs) Then
            Dim AliInf = GetInfo(AliOid)
            ' The distance along the polyline is turned back into a station, e.g. 45.2 with BegSta
            ' 1000 gives 1045.2.
            RetSta = PntSta + AliInf.BegSta
            RetOfs = PntOfs
            StationOffset = True
        End If

    End Function

End Module
