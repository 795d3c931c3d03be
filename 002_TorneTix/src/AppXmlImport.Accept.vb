Imports System.Xml
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Partial Public Class AppXmlImport

    ''' <summary>
    ''' Reads the LandXML file in FilNam (the layout AppXmlExport writes, plus plan features, pipe
    ''' networks and surface source data) and creates the kinds toggled on, each on its layer:
    ''' alignments (Alignments.CreateFromPoly), plan features (polylines), parcels
    ''' (Parcels.AddPolyline), pipe networks (ComPipes.NetworkCreate), points (Points.Add, with the
    ''' named CgPoints sets as point groups) and TIN surfaces (TinSurface, saved in the drawing) with
    ''' their boundaries, breaklines, contours and data points. A name already in the drawing is
    ''' skipped. Coordinates are northing then easting.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Both checks must pass before anything is read: GenStrings.IsValid has to accept the text
        ' and the file has to exist. Because Exit Sub comes before Me.Close, the dialog stays open
        ' so another file can be chosen.
        If Not (GenStrings.IsValid(FilNam.Text) AndAlso IO.File.Exists(FilNam.Text)) Then
            MsgBox("No Input File Designated", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        ' BegTim is the start time for the elapsed seconds echoed once the import finishes.
        Dim BegTim As Date = Now
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading LandXML File ... ", False)
        GenSystem.DoEvents()
        Dim XmlDoc As New XmlDocument
        ' With no resolver, external resources the file refers to, such as DTDs or external
        ' entities, are not fetched while it loads.
        XmlDoc.XmlResolver = Nothing
        ' Nothing catches a load failure here, so malformed XML ends the sub before the
        ' transaction starts, and the dialog stays open.
        XmlDoc.Load(FilNam.Text)
        Dim ActDbs As Database = SupExtDatabase.ActDbs
        ' Every kind is created inside this one transaction. If an exception occurs before Commit,
        ' the Using block disposes the transaction without committing it, so nothing added through
        ' it is kept.
        Using CurTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Model space is opened for write once and shared by the feature, parcel and surface
            ' drawing steps below.
            Dim MdlSpc As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)

            If AliTog.Checked Then
                For Each AliNod As XmlNode In XmlDoc.GetElementsByTagName("Alignment")
                    Dim AliNam As String = AttText(AliNod, "name")
                    Dim VtxLst As List(Of Vertex3d) = ReadGeom(AliNod)
                    ' An alignment needs at least one segment, which means two vertices. A name
                    ' that already resolves to a valid id is skipped, so reading the same file
                    ' again does not create it twice.
                    If VtxLst.Count < 2 OrElse Alignments.GetObjectId(AliNam).IsValid Then Continue For
                    Dim AliInf As Alignments.AlignInfo = Alignments.CreateFromPoly(VtxLst, AliNam, GenStrings.ToDouble(AttText(AliNod, "staStart")))
                    ' Only the horizontal object returned in HorOid is moved to the dialog's
                    ' alignment layer; LayerAdd returns the layer's id.
                    CType(AliInf.HorOid.GetObject(OpenMode.ForWrite), Entity).LayerId = SupExtDatabase.LayerAdd(ActDbs, AliLay.Text, -1)
                Next
            End If

            If FeaTog.Checked Then
                For Each FeaNod As XmlNode In XmlDoc.GetElementsByTagName("PlanFeature")
                    Dim VtxLst As List(Of Vertex3d) = ReadGeom(FeaNod)
                    If VtxLst.Count < 2 Then Continue For
                    ' The positions and the ConvertAll bulges line up one per vertex, so arcs that
                    ' ReadGeom found stay arcs. Plan features have no name check, so a second
                    ' import draws them again.
                    Dim FeaPln As Polyline = SupExtBlockRec.AddLwPolyline(MdlSpc, Vertex3dList.Points(VtxLst), VtxLst.ConvertAll(Function(VtxCur) VtxCur.Bulge))
                    FeaPln.LayerId = SupExtDatabase.LayerAdd(ActDbs, FeaLay.Text, -1)
                Next
            End If

            If ParTog.Checked Then
                For Each ParNod As XmlNode In XmlDoc.GetElementsByTagName("Parcel")
                    Dim ParNam As String = AttText(ParNod, "name")
                    Dim VtxLst As List(Of Vertex3d) = ReadGeom(ParNod)
                    ' A parcel needs three vertices to enclose an area, and a name already in
                    ' Parcels.List is skipped.
                    If VtxLst.Count < 3 OrElse Parcels.List.Contains(ParNam) Then Continue For
                    ' The boundary is written back to its first point; the closed flag stands for
                    ' that last segment.
                    If VtxLst(VtxLst.Count - 1).Point.IsEqualTo(VtxLst(0).Point) Then VtxLst.RemoveAt(VtxLst.Count - 1)
                    Dim ParPln As Polyline = SupExtBlockRec.AddLwPolyline(MdlSpc, Vertex3dList.Points(VtxLst), VtxLst.ConvertAll(Function(VtxCur) VtxCur.Bulge))
                    ' For a square read as A B C D A, the vertices A B C D remain and Closed draws
                    ' D back to A. The bulge on D belongs to the D-to-A segment, so a closing arc
                    ' is kept.
                    ParPln.Closed = True
                    ParPln.LayerId = SupExtDatabase.LayerAdd(ActDbs, ParLay.Text, -1)
                    Parcels.AddPolyline(ParNam, ParPln.ObjectId, AttText(ParNod, "desc"))
                Next
            End If

            If PipTog.Checked Then
                For Each NetNod As XmlNode In XmlDoc.GetElementsByTagName("PipeNetwork")
                    ' Both dictionaries are keyed by name and filled by assignment, so a later
                    ' structure or pipe with the same name replaces the earlier one.
                    Dim StrDic As New Dictionary(Of String, NetStructure)
                    Dim PipDic As New Dictionary(Of String, NetPipe)
                    ' Inverts are kept per "pipe|structure" so each pipe end takes the one its
                    ' structure gives for it; the sump stands in when there is none.
                    Dim InvDic As New Dictionary(Of String, Double)
                    For Each StrNod As XmlNode In Descendants(NetNod, "Struct")
                        Dim StrObj As New NetStructure(AttText(StrNod, "name"))
                        StrObj.StrDes = AttText(StrNod, "desc")
                        StrObj.RimElv = GenStrings.ToDouble(AttText(StrNod, "elevRim"))
                        StrObj.SmpElv = GenStrings.ToDouble(AttText(StrNod, "elevSump"))
                        ' Both inverts start at the sump elevation; the pipe steps below fall back
                        ' to them when no Invert element names the pipe.
                        StrObj.InvInn = StrObj.SmpElv : StrObj.InvOut = StrObj.SmpElv
                        For Each SubNod As XmlNode In StrNod.ChildNodes
                            Select Case SubNod.LocalName
                                ' Only the plan position of the center is kept, read in
                                ' northing-easting order.
                                Case "Center" : StrObj.RimLoc = SupExtPoint3d.To2D(SupExtPoint3d.Str2P3D(SubNod.InnerText, "YX"))
                                Case "CircStruct" : StrObj.StrDia = GenStrings.ToDouble(AttText(SubNod, "diameter"))
                                ' For example, an Invert with refPipe="P1" inside structure "MH2"
                                ' is stored under the key "P1|MH2".
                                Case "Invert" : InvDic(AttText(SubNod, "refPipe") & "|" & StrObj.StrNam) = GenStrings.ToDouble(AttText(SubNod, "elev"))
                            End Select
                        Next
                        StrDic(StrObj.StrNam) = StrObj
                    Next
                    For Each PipNod As XmlNode In Descendants(NetNod, "Pipe")
                        Dim PipObj As New NetPipe(AttText(PipNod, "name"))
                        PipObj.PipDes = AttText(PipNod, "desc")
                        PipObj.BegStr = AttText(PipNod, "refStart")
                        PipObj.EndStr = AttText(PipNod, "refEnd")
                        ' A pipe is dropped when either end names a structure not read in this
                        ' network.
                        If Not (StrDic.ContainsKey(PipObj.BegStr) AndAlso StrDic.ContainsKey(PipObj.EndStr)) Then Continue For
                        ' If a pipe has several CircPipe elements, the values from the last one
                        ' stand.
                        For Each CirNod As XmlNode In Descendants(PipNod, "CircPipe")
                            PipObj.PipSiz = GenStrings.ToDouble(AttText(CirNod, "diameter"))
                            PipObj.PipMat = AttText(CirNod, "material")
                            PipObj.PipThk = GenStrings.ToDouble(AttText(CirNod, "thickness"))
                        Next
                        ' Each pipe end is placed at the center of the structure it names.
                        PipObj.BegPnt = StrDic(PipObj.BegStr).RimLoc : PipObj.EndPnt = StrDic(PipObj.EndStr).RimLoc
                        ' For a pipe P1 from MH1 to MH2 with only "P1|MH2" stored, BegElv takes
                        ' MH1's InvOut, which is its sump, and EndElv takes the stored invert.
                        If Not InvDic.TryGetValue(PipObj.PipNam & "|" & PipObj.BegStr, PipObj.BegElv) Then PipObj.BegElv = StrDic(PipObj.BegStr).InvOut
                        If Not InvDic.TryGetValue(PipObj.PipNam & "|" & PipObj.EndStr, PipObj.EndElv) Then PipObj.EndElv = StrDic(PipObj.EndStr).InvInn
                        PipDic(PipObj.PipNam) = PipObj
                    Next
                    ' A network with no structures and no pipes is not created.
                    If StrDic.Count + PipDic.Count = 0 Then Continue For
                    Dim NetOid As ObjectId = ComPipes.NetworkCreate(AttText(NetNod, "name"), StrDic, PipDic, ObjectId.Null, ObjectId.Null)
                    ' The network puts its parts on a layer named after it; they go to the
                    ' dialog's pipe and structure layers instead.
                    For Each EntOid As ObjectId In CType(NetOid.GetObject(OpenMode.ForRead), Group).GetAllEntityIds
                        Dim EntObj As Entity = CType(EntOid.GetObject(OpenMode.ForWrite), Entity)
                        ' Parts that are Mline objects go on the pipe layer; every other part goes
                        ' on the structure layer.
                        EntObj.LayerId = SupExtDatabase.LayerAdd(ActDbs, If(TypeOf EntObj Is Mline, PipLay.Text, StrLay.Text), -1)
                    Next
                Next
            End If

            If PntTog.Checked Then
                ' The points of all CgPoints sets are gathered into one list so Points.Add is
                ' called once. PntNam keeps the names already taken.
                Dim PntLst As New List(Of SurveyPoint)
                Dim PntNam As New List(Of String)
                Dim GrpDic As New Dictionary(Of String, List(Of String))
                For Each SetNod As XmlNode In XmlDoc.GetElementsByTagName("CgPoints")
                    Dim GrpNam As String = AttText(SetNod, "name")
                    ' Only named sets become groups. Sets that share a name feed one member list.
                    If GrpNam.Length > 0 AndAlso Not GrpDic.ContainsKey(GrpNam) Then GrpDic.Add(GrpNam, New List(Of String))
                    For Each PntNod As XmlNode In SetNod.ChildNodes
                        If PntNod.LocalName <> "CgPoint" Then Continue For
                        Dim PntRef As String = AttText(PntNod, "pntRef")
                        If PntRef.Length = 0 Then PntRef = AttText(PntNod, "name")
                        ' Every reference joins its group, including one that only names a point
                        ' given in full in another set.
                        If GrpNam.Length > 0 Then GrpDic(GrpNam).Add(PntRef)
                        ' A reference only names a point listed elsewhere in the file.
                        If PntNod.InnerText.Trim.Length = 0 OrElse PntNam.Contains(PntRef) Then Continue For
                        ' Because of the PntNam check above, a name given in full twice is created
                        ' once, and the first occurrence wins.
                        Dim SvyPnt As New SurveyPoint(SupExtPoint3d.Str2P3D(PntNod.InnerText, "YXZ"))
                        If PntRef.Length > 0 Then SvyPnt.Point = PntRef
                        ' The code attribute is preferred; desc is used only when code is empty.
                        SvyPnt.RawDescription = If(AttText(PntNod, "code").Length > 0, AttText(PntNod, "code"), AttText(PntNod, "desc"))
                        SvyPnt.Layer = PntLay.Text
                        PntLst.Add(SvyPnt) : PntNam.Add(PntRef)
                    Next
                Next
                Points.Add(PntLst, True)
                ' The groups are filled after Points.Add, so the points they name have already
                ' been added.
                For Each GrpKvp As KeyValuePair(Of String, List(Of String)) In GrpDic
                    Points.GroupAdd(GrpKvp.Key)
                    Points.GroupPointsAdd(GrpKvp.Key, GrpKvp.Value)
                Next
            End If

            If SurTog.Checked Then
                ' A surface whose name is already in the drawing is skipped whole, and its
                ' boundaries, breaklines, contours and data points are not drawn either.
                Dim SurDic As Dictionary(Of String, String) = Surfaces.GetNameDict
                For Each SurNod As XmlNode In XmlDoc.GetElementsByTagName("Surface")
                    Dim SurNam As String = AttText(SurNod, "name")
                    If SurDic.ContainsKey(SurNam) Then
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Surface Import Error, [" & SurNam & "] Already Exists !!!", True)
                        Continue For
                    End If
                    ' Point ids are the file's own; triangles refer to them by id.
                    Dim PntIdx As New Dictionary(Of String, Integer)
                    Dim PntLst As New List(Of Point3d)
                    Dim TriLst As New List(Of TinSupport.TinTriangle)
                    For Each PntNod As XmlNode In Descendants(SurNod, "P")
                        ' Each id maps to its zero-based position in PntLst. With P ids 10, 11 and
                        ' 12, the face "12 10 11" becomes Id1=2, Id2=0, Id3=1. A repeated id
                        ' points to its later P, and the earlier point stays in the list.
                        PntIdx(AttText(PntNod, "id")) = PntLst.Count
                        PntLst.Add(SupExtPoint3d.Str2P3D(PntNod.InnerText, "YXZ"))
                    Next
                    For Each FacNod As XmlNode In Descendants(SurNod, "F")
                        ' i='1' marks a face left out of the surface.
                        If AttText(FacNod, "i") = "1" Then Continue For
                        ' An id that no P element declared makes the PntIdx lookup throw, which
                        ' ends the whole import before Commit.
                        Dim IdxStr() As String = FacNod.InnerText.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                        Dim TriCur As New TinSupport.TinTriangle
                        TriCur.Id1 = PntIdx(IdxStr(0)) : TriCur.Id2 = PntIdx(IdxStr(1)) : TriCur.Id3 = PntIdx(IdxStr(2))
                        TriLst.Add(TriCur)
                    Next
                    ' With fewer than three points no TIN is made, but the source data below is
                    ' still drawn when its toggle is on.
                    If PntLst.Count > 2 Then
                        Dim SurTin As New TinSurface
                        SurTin.ShowPrompt(False)
                        SurTin.Description = AttText(SurNod, "desc")
                        SurTin.SetPoints(PntLst)
                        SurTin.SetTriangleIds(TriLst)
                        ' Without faces the surface is triangulated from its points.
                        If TriLst.Count = 0 Then SurTin.Build(True) Else SurTin.IsValid = True
                        SurTin.SaveTin(SurNam)
                        SurTin.DoDrawables()
                    End If
                    ' The source data is drawn: boundaries and breaklines as 3D polylines,
                    ' contours as polylines at their elevation, data points as points.
                    If BndTog.Checked Then DrawLists(MdlSpc, Descendants(SurNod, "Boundary"), BndLay.Text, False)
                    If BrkTog.Checked Then DrawLists(MdlSpc, Descendants(SurNod, "Breakline"), BrkLay.Text, False)
                    If ConTog.Checked Then DrawLists(MdlSpc, Descendants(SurNod, "Contour"), ConLay.Text, False)
                    ' Only the data points are drawn as point entities; the other three lists
                    ' become polylines.
                    If DatTog.Checked Then DrawLists(MdlSpc, Descendants(SurNod, "DataPoints"), DatLay.Text, True)
                Next
            End If

            ' Commit keeps everything added above. It is reached only when no step has thrown.
            CurTrn.Commit()
        End Using
        ' The elapsed time uses the format "0.0000 Seconds", so 2.5 seconds is echoed as "2.5000
        ' Seconds".
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading LandXML File ... " & Now.Subtract(BegTim).TotalSeconds.ToString("0.0000 Seconds"), True)
        GenSystem.DoEvents()
        ' The dialog closes only after a completed import.
        Me.Close()
    End Sub

    ''' <summary>
    ''' The vertices of the element's CoordGeom: each Line or Curve adds its start (a curve with
    ''' the bulge of its arc), and the last one its end. For example, a curve from 10 0 to 0 10
    ''' about 0 0, rot ccw, is a quarter circle: bulge tan(90°/4) = 0.4142.
    ''' </summary>
    Private Shared Function ReadGeom(ByVal OwnNod As XmlNode) As List(Of Vertex3d)
        Dim VtxLst As New List(Of Vertex3d)
        ' EndPnt holds the end of the segment just read. It is added as a gap vertex before the
        ' next segment and as the final vertex after the last one.
        Dim EndPnt As Point3d
        ' All CoordGeom elements below the owner are chained in document order into a single
        ' vertex list.
        For Each GeoNod As XmlNode In Descendants(OwnNod, "CoordGeom")
            For Each SegNod As XmlNode In GeoNod.ChildNodes
                ' Any other child element is passed over, and the gap rule below bridges its span
                ' with a straight run.
                If SegNod.LocalName <> "Line" AndAlso SegNod.LocalName <> "Curve" Then Continue For
                Dim BegPnt As Point3d = SegPoint(SegNod, "Start")
                ' A gap between two segments is kept as a straight run.
                If VtxLst.Count > 0 AndAlso Not SupExtPoint3d.To2D(EndPnt).IsEqualTo(SupExtPoint3d.To2D(BegPnt)) Then VtxLst.Add(New Vertex3d(EndPnt))
                EndPnt = SegPoint(SegNod, "End")
                Dim BlgVal As Double = 0.0
                If SegNod.LocalName = "Curve" Then
                    Dim CenPnt As Point3d = SegPoint(SegNod, "Center")
                    ' The sweep is the end angle minus the start angle about the center. For start
                    ' (10,0), end (0,10) and center (0,0), it is π/2 − 0 = π/2.
                    Dim SwpAng As Double = Math.Atan2(EndPnt.Y - CenPnt.Y, EndPnt.X - CenPnt.X) - Math.Atan2(BegPnt.Y - CenPnt.Y, BegPnt.X - CenPnt.X)
                    Dim CloWis As Boolean = AttText(SegNod, "rot").ToLower = "cw"
                    If CloWis Then SwpAng = -SwpAng
                    ' For a clockwise curve the same points give −π/2, which becomes 3π/2 here. A
                    ' zero sweep, where start and end coincide, becomes 2π.
                    If SwpAng <= 0 Then SwpAng += 2 * Math.PI
                    ' The bulge is the tangent of a quarter of the sweep, negative for clockwise.
                    ' The clockwise example gives −tan(3π/8) ≈ −2.4142.
                    BlgVal = Math.Tan(SwpAng / 4) * If(CloWis, -1, 1)
                End If
                ' The bulge sits on the start vertex because it describes the segment leaving that
                ' vertex.
                VtxLst.Add(New Vertex3d(BegPnt, BlgVal))
            Next
        Next
        ' The closing vertex has zero bulge. An owner with no Line or Curve returns an empty list,
        ' which the callers' count checks skip.
        If VtxLst.Count > 0 Then VtxLst.Add(New Vertex3d(EndPnt))
        Return VtxLst
    End Function

    ''' <summary>
    ''' Draws each element's PntList2D/PntList3D on the layer: as points, or as one polyline (3D,
    ''' or at the element's elev when the list is 2D).
    ''' </summary>
    Private Shared Sub DrawLists(ByVal MdlSpc As BlockTableRecord, ByVal OwnLst As List(Of XmlNode), ByVal LayNam As String, ByVal AsPnts As Boolean)
        ' The layer is looked up once and shared by every entity this call draws.
        Dim LayOid As ObjectId = SupExtDatabase.LayerAdd(MdlSpc.Database, LayNam, -1)
        For Each OwnNod As XmlNode In OwnLst
            For Each LstNod As XmlNode In OwnNod.ChildNodes
                ' Both PntList2D and PntList3D pass this test, as does any child whose name starts
                ' with PntList.
                If Not LstNod.LocalName.StartsWith("PntList") Then Continue For
                Dim NumStr() As String = LstNod.InnerText.Split(New Char() {" "c, ","c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                Dim AxsCnt As Integer = If(LstNod.LocalName = "PntList2D", 2, 3)
                Dim PntLst As New List(Of Point3d)
                ' The loop stops at the last complete tuple. For seven numbers in a 3D list,
                ' NumIdx takes 0 and 3, and the seventh number is ignored.
                For NumIdx As Integer = 0 To NumStr.Length - AxsCnt Step AxsCnt
                    ' The first number of each tuple is the northing, which becomes Y, and the
                    ' second is the easting, which becomes X.
                    PntLst.Add(New Point3d(GenStrings.ToDouble(NumStr(NumIdx + 1)), GenStrings.ToDouble(NumStr(NumIdx)),
                                           If(AxsCnt = 3, GenStrings.ToDouble(NumStr(NumIdx + 2)), GenStrings.ToDouble(AttText(OwnNod, "elev")))))
                Next
                If AsPnts Then
                    For Each PntCur As Point3d In PntLst
                        CType(SupExtBlockRec.AddPoint(MdlSpc, PntCur).GetObject(OpenMode.ForWrite), Entity).LayerId = LayOid
                    Next
                ElseIf PntLst.Count > 1 Then
                    Dim NewEnt As Entity
                    ' A single-point list draws nothing. 2D lists become lightweight polylines and
                    ' 3D lists become 3D polylines.
                    If AxsCnt = 2 Then NewEnt = SupExtBlockRec.AddLwPolyline(MdlSpc, PntLst, Nothing) Else NewEnt = SupExtBlockRec.Add3dPolyline(MdlSpc, PntLst)
                    NewEnt.LayerId = LayOid
                End If
            Next
        Next
    End Sub

    ''' <summary>The point in the child element's text (northing easting [elevation]).</summary>
    Private Shared Function SegPoint(ByVal SegNod As XmlNode, ByVal ChdNam As String) As Point3d
        For Each ChdNod As XmlNode In SegNod.ChildNodes
            ' The first child with that local name wins.
            If ChdNod.LocalName = ChdNam Then Return SupExtPoint3d.Str2P3D(ChdNod.InnerText, "YXZ")
        Next
        ' A missing child gives the origin, so a Curve without a Center sweeps about (0,0).
        Return Point3d.Origin
    End Function

    ''' <summary>The elements of the given local name below OwnNod, in document order.</summary>
    Private Shared Function Descendants(ByVal OwnNod As XmlNode, ByVal LocNam As String) As List(Of XmlNode)
        Dim RetLst As New List(Of XmlNode)
        For Each XmlNod As XmlNode In OwnNod.SelectNodes(".//*[local-name()='" & LocNam & "']")
            RetLst.Add(XmlNod)
        Next
        Return RetLst
    End Function

    ''' <summary>The attribute's text, or "" when the element lacks it.</summary>
    Private Shared Function AttText(ByVal XmlNod As XmlNode, ByVal AttNam As String) As String
        ' Attributes is Nothing for nodes that are not elements, and the lookup returns Nothing
        ' when the element lacks the attribute.
        Dim XmlAtt As XmlAttribute = If(XmlNod.Attributes Is Nothing, Nothing, XmlNod.Attributes(AttNam))
        Return If(XmlAtt Is Nothing, "", XmlAtt.Value)
    End Function

End Class
