' Host stand-in: plain DXF reading and writing of the in-memory drawing (the stand-in's drawing files,
' also under a .dwg name): tables, blocks, the common entities with their xdata, dictionaries and xrecords.
Imports System.Globalization
Imports System.IO
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Friend NotInheritable Class DxfFile
        Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        ' ============================== writing ==============================

        Private ReadOnly W As TextWriter
        Private ReadOnly Db As Database

        Private Sub New(writer As TextWriter, db As Database)
            W = writer
            Me.Db = db
        End Sub

        ''' <summary>
        ''' The precision argument is never used here, and every double is written in round-trip
        ''' form. AutoCAD's DXF output instead rounds real values to the given number of decimal
        ''' places.
        ''' </summary>
        Friend Shared Sub Write(db As Database, fileName As String, precision As Integer)
            Using Sw As New StreamWriter(fileName, False, New Text.UTF8Encoding(False))
                Dim F As New DxfFile(Sw, db)
                F.WriteAll()
            End Using
        End Sub

        Private Sub P(code As Integer, value As String)
            W.WriteLine(code.ToString(Inv).PadLeft(3))
            W.WriteLine(value)
        End Sub
        Private Sub P(code As Integer, value As Double)
            P(code, value.ToString("R", Inv))
        End Sub
        Private Sub P(code As Integer, value As Integer)
            P(code, value.ToString(Inv))
        End Sub
        Private Sub Pt(code As Integer, value As Point3d)
            P(code, value.X)
            P(code + 10, value.Y)
            P(code + 20, value.Z)
        End Sub
        Private Sub Vec(code As Integer, value As Vector3d)
            P(code, value.X)
            P(code + 10, value.Y)
            P(code + 20, value.Z)
        End Sub
        Private Sub H(obj As DBObject)
            P(5, obj.Handle.ToString())
            If obj.OwnerSlot IsNot Nothing Then P(330, obj.OwnerSlot.HandleValue.ToString("X"))
        End Sub

        Private Sub WriteAll()
            P(0, "SECTION")
            P(2, "HEADER")
            P(9, "$ACADVER") : P(1, "AC1015")
            P(9, "$HANDSEED") : P(5, Db.Handseed.ToString())
            P(9, "$INSUNITS") : P(70, CInt(Db.Insunits))
            P(9, "$LUNITS") : P(70, Db.Lunits)
            P(9, "$LUPREC") : P(70, Db.Luprec)
            P(9, "$TEXTSIZE") : P(40, Db.Textsize)
            P(9, "$PDMODE") : P(70, Db.Pdmode)
            P(9, "$PDSIZE") : P(40, Db.Pdsize)
            P(9, "$LTSCALE") : P(40, Db.Ltscale)
            P(9, "$DIMSCALE") : P(40, Db.Dimscale)
            P(9, "$CLAYER") : P(8, DirectCast(Db.Clayer.Slot.Obj, SymbolTableRecord).Name)
            P(9, "$TEXTSTYLE") : P(7, DirectCast(Db.Textstyle.Slot.Obj, SymbolTableRecord).Name)
            Db.UpdateExt(True)
            P(9, "$EXTMIN") : Pt(10, Db.Extmin)
            P(9, "$EXTMAX") : Pt(10, Db.Extmax)
            P(0, "ENDSEC")

            P(0, "SECTION")
            P(2, "TABLES")
            WriteTable("LTYPE", Db.LinetypeTableSlot, AddressOf WriteLinetype)
            WriteTable("LAYER", Db.LayerTableSlot, AddressOf WriteLayer)
            WriteTable("STYLE", Db.TextStyleTableSlot, AddressOf WriteStyle)
            WriteTable("APPID", Db.RegAppTableSlot, Sub(r)
                                                          P(0, "APPID")
                                                          H(r)
                                                          P(2, DirectCast(r, SymbolTableRecord).Name)
                                                          P(70, 0)
                                                      End Sub)
            WriteTable("BLOCK_RECORD", Db.BlockTableSlot, Sub(r)
                                                                P(0, "BLOCK_RECORD")
                                                                H(r)
                                                                P(2, DirectCast(r, SymbolTableRecord).Name)
                                                            End Sub)
            P(0, "ENDSEC")

            P(0, "SECTION")
            P(2, "BLOCKS")
            For Each Id As ObjectId In DirectCast(Db.BlockTableSlot.Obj, BlockTable)
                Dim B As BlockTableRecord = DirectCast(Id.Slot.Obj, BlockTableRecord)
                P(0, "BLOCK")
                H(B)
                P(8, "0")
                P(2, B.Name)
                P(70, If(B.IsAnonymous, 1, 0) Or If(B.HasAttributeDefinitions, 2, 0))
                Pt(10, B.Origin)
                P(3, B.Name)
                If B.Comments.Length > 0 Then P(4, B.Comments)
                If Not B.IsLayout Then
                    For Each S As IdSlot In B.Live()
                        WriteEntity(DirectCast(S.Obj, Entity))
                    Next
                End If
                P(0, "ENDBLK")
                P(8, "0")
            Next
            P(0, "ENDSEC")

            P(0, "SECTION")
            P(2, "ENTITIES")
            For Each Name As String In {BlockTableRecord.ModelSpace, BlockTableRecord.PaperSpace}
                Dim B As BlockTableRecord = DirectCast(DirectCast(Db.BlockTableSlot.Obj, SymbolTable).Find(Name).Obj, BlockTableRecord)
                For Each S As IdSlot In B.Live()
                    WriteEntity(DirectCast(S.Obj, Entity))
                Next
            Next
            P(0, "ENDSEC")

            P(0, "SECTION")
            P(2, "OBJECTS")
            WriteObject(Db.NodSlot.Obj)
            For Each S As IdSlot In Db.AllSlots()
                If S.Obj.IsErased Then Continue For
                If TypeOf S.Obj Is DBDictionary AndAlso S.Obj.OwnerSlot IsNot Nothing AndAlso Not TypeOf S.Obj.OwnerSlot.Obj Is DBDictionary Then WriteObject(S.Obj)
            Next
            P(0, "ENDSEC")
            P(0, "EOF")
        End Sub

        Private Sub WriteTable(name As String, table As IdSlot, writeRecord As Action(Of DBObject))
            P(0, "TABLE")
            P(2, name)
            P(5, table.HandleValue.ToString("X"))
            For Each Id As ObjectId In DirectCast(table.Obj, SymbolTable)
                writeRecord(Id.Slot.Obj)
            Next
            P(0, "ENDTAB")
        End Sub

        Private Sub WriteLinetype(r As DBObject)
            Dim L As LinetypeTableRecord = DirectCast(r, LinetypeTableRecord)
            P(0, "LTYPE")
            H(L)
            P(2, L.Name)
            P(70, 0)
            P(3, L.AsciiDescription)
            P(72, 65)
            P(73, L.NumDashes)
            P(40, L.PatternLength)
            For I As Integer = 0 To L.NumDashes - 1
                P(49, L.DashLengthAt(I))
                P(74, 0)
            Next
        End Sub

        Private Sub WriteLayer(r As DBObject)
            Dim L As LayerTableRecord = DirectCast(r, LayerTableRecord)
            P(0, "LAYER")
            H(L)
            P(2, L.Name)
            P(70, If(L.IsFrozen, 1, 0) Or If(L.IsLocked, 4, 0))
            P(62, If(L.IsOff, -1, 1) * Math.Max(1, CInt(L.Color.ColorIndex)))
            If L.Color.ColorMethod = ColorMethod.ByColor Then P(420, (CInt(L.Color.Red) << 16) Or (CInt(L.Color.Green) << 8) Or L.Color.Blue)
            P(6, If(L.LinetypeSlot Is Nothing, "Continuous", DirectCast(L.LinetypeSlot.Obj, SymbolTableRecord).Name))
            P(290, If(L.IsPlottable, 1, 0))
            P(370, CInt(L.LineWeight))
            WriteXData(L)
        End Sub

        Private Sub WriteStyle(r As DBObject)
            Dim S As TextStyleTableRecord = DirectCast(r, TextStyleTableRecord)
            P(0, "STYLE")
            H(S)
            P(2, S.Name)
            P(70, 0)
            P(40, S.TextSize)
            P(41, S.XScale)
            P(50, S.ObliquingAngle * 180 / Math.PI)
            P(42, S.PriorSize)
            P(3, S.FileName)
            P(4, S.BigFontFileName)
        End Sub

        Private Sub Common(e As Entity, dxf As String)
            P(0, dxf)
            H(e)
            If Not e.ExtensionDictionary.IsNull Then
                P(102, "{ACAD_XDICTIONARY")
                P(360, e.ExtensionDictionary.Handle.ToString())
                P(102, "}")
            End If
            P(8, e.Layer)
            If e.Linetype <> "ByLayer" Then P(6, e.Linetype)
            If e.Color.ColorMethod <> ColorMethod.ByLayer Then
                P(62, CInt(e.Color.ColorIndex))
                If e.Color.ColorMethod = ColorMethod.ByColor Then P(420, (CInt(e.Color.Red) << 16) Or (CInt(e.Color.Green) << 8) Or e.Color.Blue)
            End If
            If e.LineWeight <> LineWeight.ByLayer Then P(370, CInt(e.LineWeight))
            If e.LinetypeScale <> 1 Then P(48, e.LinetypeScale)
            If Not e.Visible Then P(60, 1)
        End Sub

        Private Sub WriteXData(o As DBObject)
            For Each Kv As KeyValuePair(Of String, TypedValue()) In o.XDataApps
                P(1001, Kv.Key)
                For Each Tv As TypedValue In Kv.Value
                    Dim C As Integer = Tv.TypeCode
                    Select Case C
                        Case 1010 To 1013
                            Dim Q As Point3d = If(TypeOf Tv.Value Is Point3d, DirectCast(Tv.Value, Point3d), Point3d.Origin)
                            Pt(C, Q)
                        Case 1040 To 1042
                            P(C, Convert.ToDouble(Tv.Value, Inv))
                        Case 1070, 1071
                            P(C, Convert.ToInt64(Tv.Value, Inv).ToString(Inv))
                        Case 1004
                            Dim B As Byte() = TryCast(Tv.Value, Byte())
                            P(C, If(B Is Nothing, "", BitConverter.ToString(B).Replace("-", "")))
                        Case Else
                            P(C, If(Tv.Value Is Nothing, "", Convert.ToString(Tv.Value, Inv)))
                    End Select
                Next
            Next
        End Sub

        Private Sub WriteEntity(e As Entity)
            Select Case True
                Case TypeOf e Is Line
                    Dim L As Line = DirectCast(e, Line)
                    Common(e, "LINE")
                    Pt(10, L.StartPoint) : Pt(11, L.EndPoint)
                Case TypeOf e Is Circle
                    Dim C As Circle = DirectCast(e, Circle)
                    Common(e, "CIRCLE")
                    Pt(10, ToOcs(C.Center, C.Normal)) : P(40, C.Radius) : Vec(210, C.Normal)
                Case TypeOf e Is Arc
                    Dim A As Arc = DirectCast(e, Arc)
                    Common(e, "ARC")
                    Pt(10, ToOcs(A.Center, A.Normal)) : P(40, A.Radius)
                    P(50, A.StartAngle * 180 / Math.PI) : P(51, A.EndAngle * 180 / Math.PI) : Vec(210, A.Normal)
                Case TypeOf e Is Ellipse
                    Dim El As Ellipse = DirectCast(e, Ellipse)
                    Common(e, "ELLIPSE")
                    Pt(10, El.Center) : Vec(11, El.MajorAxis) : Vec(210, El.Normal) : P(40, El.RadiusRatio)
                    P(41, El.StartParam) : P(42, El.EndParam)
                Case TypeOf e Is Spline
                    Dim S As Spline = DirectCast(e, Spline)
                    Common(e, "SPLINE")
                    P(70, If(S.Closed, 1, 0) Or 8)
                    P(71, S.Degree)
                    If S.HasFitData Then
                        P(74, S.NumFitPoints)
                        For I As Integer = 0 To S.NumFitPoints - 1
                            Pt(11, S.GetFitPointAt(I))
                        Next
                    Else
                        P(73, S.NumControlPoints)
                        For I As Integer = 0 To S.NumControlPoints - 1
                            Pt(10, S.GetControlPointAt(I))
                        Next
                    End If
                Case TypeOf e Is Polyline
                    Dim Pl As Polyline = DirectCast(e, Polyline)
                    Common(e, "LWPOLYLINE")
                    P(90, Pl.NumberOfVertices)
                    P(70, If(Pl.Closed, 1, 0) Or If(Pl.Plinegen, 128, 0))
                    P(38, Pl.Elevation)
                    For I As Integer = 0 To Pl.NumberOfVertices - 1
                        Dim V As Point2d = Pl.GetPoint2dAt(I)
                        P(10, V.X) : P(20, V.Y)
                        If Pl.GetStartWidthAt(I) <> 0 OrElse Pl.GetEndWidthAt(I) <> 0 Then P(40, Pl.GetStartWidthAt(I)) : P(41, Pl.GetEndWidthAt(I))
                        If Pl.GetBulgeAt(I) <> 0 Then P(42, Pl.GetBulgeAt(I))
                    Next
                    Vec(210, Pl.Normal)
                Case TypeOf e Is Polyline3d
                    Dim Pl As Polyline3d = DirectCast(e, Polyline3d)
                    Common(e, "POLYLINE")
                    P(66, 1) : Pt(10, Point3d.Origin) : P(70, 8 Or If(Pl.Closed, 1, 0))
                    WriteXData(e)
                    For Each V As Vertex In Pl.LiveVerts()
                        Common(V, "VERTEX")
                        Pt(10, DirectCast(V, PolylineVertex3d).Position)
                        P(70, 32)
                    Next
                    P(0, "SEQEND")
                    P(8, e.Layer)
                    Return
                Case TypeOf e Is Polyline2d
                    Dim Pl As Polyline2d = DirectCast(e, Polyline2d)
                    Common(e, "POLYLINE")
                    P(66, 1) : Pt(10, New Point3d(0, 0, Pl.Elevation)) : P(70, If(Pl.Closed, 1, 0)) : Vec(210, Pl.Normal)
                    WriteXData(e)
                    For Each V As Vertex2d In Pl.VertexObjects()
                        Common(V, "VERTEX")
                        Pt(10, New Point3d(V.Position.X, V.Position.Y, Pl.Elevation))
                        If V.StartWidth <> 0 OrElse V.EndWidth <> 0 Then P(40, V.StartWidth) : P(41, V.EndWidth)
                        If V.Bulge <> 0 Then P(42, V.Bulge)
                        P(70, 0)
                    Next
                    P(0, "SEQEND")
                    P(8, e.Layer)
                    Return
                Case TypeOf e Is PolyFaceMesh
                    Dim Pm As PolyFaceMesh = DirectCast(e, PolyFaceMesh)
                    Common(e, "POLYLINE")
                    P(66, 1) : Pt(10, Point3d.Origin) : P(70, 64) : P(71, CInt(Pm.NumVertices)) : P(72, CInt(Pm.NumFaces))
                    WriteXData(e)
                    For Each V As Vertex In Pm.LiveVerts()
                        Common(V, "VERTEX")
                        If TypeOf V Is PolyFaceMeshVertex Then
                            Pt(10, DirectCast(V, PolyFaceMeshVertex).Position)
                            P(70, 192)
                        Else
                            Dim F As FaceRecord = DirectCast(V, FaceRecord)
                            Pt(10, Point3d.Origin)
                            P(70, 128)
                            For K As Short = 0 To 3
                                If F.GetVertexAt(K) <> 0 Then P(71 + K, CInt(F.GetVertexAt(K)))
                            Next
                        End If
                    Next
                    P(0, "SEQEND")
                    P(8, e.Layer)
                    Return
                Case TypeOf e Is DBPoint
                    Common(e, "POINT")
                    Pt(10, DirectCast(e, DBPoint).Position)
                Case TypeOf e Is AttributeDefinition
                    Dim T As AttributeDefinition = DirectCast(e, AttributeDefinition)
                    Common(e, "ATTDEF")
                    WriteTextBody(T)
                    P(3, T.Prompt) : P(2, T.Tag) : P(70, If(T.Invisible, 1, 0) Or If(T.Constant, 2, 0) Or If(T.Verifiable, 4, 0) Or If(T.Preset, 8, 0))
                    If T.VerticalMode <> TextVerticalMode.TextBase Then P(74, CInt(T.VerticalMode))
                Case TypeOf e Is DBText
                    Dim T As DBText = DirectCast(e, DBText)
                    Common(e, "TEXT")
                    WriteTextBody(T)
                    If T.VerticalMode <> TextVerticalMode.TextBase Then P(73, CInt(T.VerticalMode))
                Case TypeOf e Is MText
                    Dim M As MText = DirectCast(e, MText)
                    Common(e, "MTEXT")
                    Pt(10, M.Location) : P(40, M.TextHeight) : P(41, M.Width) : P(71, CInt(M.Attachment))
                    Dim C As String = M.Contents
                    While C.Length > 250
                        P(3, C.Substring(0, 250))
                        C = C.Substring(250)
                    End While
                    P(1, C)
                    P(7, StyleName(M.TextStyleId))
                    P(50, M.Rotation * 180 / Math.PI)
                ' A table entity is left out of the written file entirely. AutoCAD writes it as an
                ' ACAD_TABLE entity, so a table saved here does not come back when the file is
                ' read.
                Case TypeOf e Is Table
                    Return
                Case TypeOf e Is BlockReference
                    Dim B As BlockReference = DirectCast(e, BlockReference)
                    Common(e, "INSERT")
                    Dim Atts As List(Of AttributeReference) = B.Attributes.Where(Function(a) Not a.IsErased).ToList()
                    If Atts.Count > 0 Then P(66, 1)
                    P(2, B.Name)
                    Pt(10, B.Position)
                    P(41, B.ScaleFactors.X) : P(42, B.ScaleFactors.Y) : P(43, B.ScaleFactors.Z)
                    P(50, B.Rotation * 180 / Math.PI)
                    Vec(210, B.Normal)
                    WriteXData(e)
                    If Atts.Count > 0 Then
                        For Each A As AttributeReference In Atts
                            Common(A, "ATTRIB")
                            WriteTextBody(A)
                            P(2, A.Tag) : P(70, If(A.Invisible, 1, 0))
                            If A.VerticalMode <> TextVerticalMode.TextBase Then P(74, CInt(A.VerticalMode))
                            WriteXData(A)
                        Next
                        P(0, "SEQEND")
                        P(8, e.Layer)
                    End If
                    Return
                Case TypeOf e Is Face
                    Dim F As Face = DirectCast(e, Face)
                    Common(e, "3DFACE")
                    Dim Hid As Integer = 0
                    For K As Short = 0 To 3
                        Pt(10 + K, F.GetVertexAt(K))
                        If Not F.IsEdgeVisibleAt(K) Then Hid = Hid Or (1 << K)
                    Next
                    P(70, Hid)
                Case TypeOf e Is Solid
                    Dim S As Solid = DirectCast(e, Solid)
                    Common(e, "SOLID")
                    For K As Short = 0 To 3
                        Pt(10 + K, S.GetPointAt(K))
                    Next
                Case TypeOf e Is Hatch
                    Dim Ht As Hatch = DirectCast(e, Hatch)
                    Common(e, "HATCH")
                    Pt(10, New Point3d(0, 0, Ht.Elevation)) : Vec(210, Ht.Normal)
                    ' Each boundary loop is written only as a polyline of vertices and bulges,
                    ' with no pattern definition lines. AutoCAD writes edge-type loops and the
                    ' pattern's definition lines in its HATCH records.
                    P(2, Ht.PatternName) : P(70, If(Ht.IsSolidFill, 1, 0)) : P(71, 0)
                    P(91, Ht.NumberOfLoops)
                    For I As Integer = 0 To Ht.NumberOfLoops - 1
                        Dim Lp As HatchLoop = Ht.GetLoopAt(I)
                        Dim S As List(Of Seg) = Lp.Segs(Ht.Elevation)
                        P(92, CInt(Lp.LoopType) Or 2)
                        P(72, If(S.Any(Function(x) x.IsArc), 1, 0)) : P(73, 1) : P(93, S.Count)
                        For Each X As Seg In S
                            P(10, X.P0.X) : P(20, X.P0.Y)
                            If S.Any(Function(q) q.IsArc) Then P(42, X.Bulge)
                        Next
                        P(97, 0)
                    Next
                    P(75, 0) : P(76, CInt(Ht.PatternType))
                    If Not Ht.IsSolidFill Then P(52, Ht.PatternAngle * 180 / Math.PI) : P(41, Ht.PatternScale) : P(77, 0) : P(78, 0)
                    P(98, 0)
                Case TypeOf e Is Leader
                    Dim Ld As Leader = DirectCast(e, Leader)
                    Common(e, "LEADER")
                    P(71, If(Ld.HasArrowHead, 1, 0)) : P(76, Ld.NumVertices)
                    For I As Integer = 0 To Ld.NumVertices - 1
                        Pt(10, Ld.VertexAt(I))
                    Next
                Case Else
                    ' other kinds are not kept in the stand-in's files: write their outline as lines
                    Dim Col As New DBObjectCollection()
                    Try
                        e.Explode(Col)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        Return
                    End Try
                    For Each O As DBObject In Col
                        If TypeOf O Is Entity AndAlso O.GetType() IsNot e.GetType() Then WriteEntity(DirectCast(O, Entity))
                    Next
                    Return
            End Select
            WriteXData(e)
        End Sub

        Private Sub WriteTextBody(t As DBText)
            Pt(10, t.Position)
            P(40, t.Height)
            P(1, t.TextString)
            If t.Rotation <> 0 Then P(50, t.Rotation * 180 / Math.PI)
            If t.WidthFactor <> 1 Then P(41, t.WidthFactor)
            P(7, StyleName(t.TextStyleId))
            If t.HorizontalMode <> TextHorizontalMode.TextLeft Then P(72, CInt(t.HorizontalMode))
            If Not t.IsDefaultAlignment Then Pt(11, t.AlignmentPoint)
        End Sub

        Private Shared Function StyleName(id As ObjectId) As String
            Return If(id.IsNull OrElse id.Slot.Obj Is Nothing, "Standard", DirectCast(id.Slot.Obj, SymbolTableRecord).Name)
        End Function

        Private Shared Function ToOcs(p As Point3d, normal As Vector3d) As Point3d
            If IsZ(normal) Then Return p
            Return p.TransformBy(OcsToWcs(normal).Inverse())
        End Function

        Private Shared Function FromOcs(p As Point3d, normal As Vector3d) As Point3d
            If IsZ(normal) Then Return p
            Return p.TransformBy(OcsToWcs(normal))
        End Function

        Private Sub WriteObject(o As DBObject)
            If TypeOf o Is DBDictionary Then
                Dim D As DBDictionary = DirectCast(o, DBDictionary)
                P(0, "DICTIONARY")
                H(D)
                For Each E As DBDictionaryEntry In D
                    P(3, E.Key)
                    P(350, E.Value.Handle.ToString())
                Next
                WriteXData(D)
                For Each E As DBDictionaryEntry In D
                    WriteObject(E.Value.Slot.Obj)
                Next
            ElseIf TypeOf o Is Xrecord Then
                Dim X As Xrecord = DirectCast(o, Xrecord)
                P(0, "XRECORD")
                H(X)
                Dim Data As ResultBuffer = X.Data
                If Data IsNot Nothing Then
                    For Each Tv As TypedValue In Data
                        WriteValue(Tv)
                    Next
                End If
            ElseIf TypeOf o Is Group Then
                Dim G As Group = DirectCast(o, Group)
                P(0, "GROUP")
                H(G)
                P(300, G.Description)
                P(70, If(G.IsAnonymous, 1, 0))
                P(71, If(G.Selectable, 1, 0))
                For Each Id As ObjectId In G.GetAllEntityIds()
                    P(340, Id.Handle.ToString())
                Next
                WriteXData(G)
            End If
        End Sub

        ''' <summary>A value of an xrecord, written by the type its group code stands for.</summary>
        Private Sub WriteValue(tv As TypedValue)
            Dim C As Integer = tv.TypeCode
            Dim V As Object = tv.Value
            If TypeOf V Is Point3d Then
                Pt(C, DirectCast(V, Point3d))
            ElseIf TypeOf V Is Point2d Then
                Dim Q As Point2d = DirectCast(V, Point2d)
                P(C, Q.X) : P(C + 10, Q.Y)
            ElseIf TypeOf V Is ObjectId Then
                P(C, DirectCast(V, ObjectId).Handle.ToString())
            ElseIf TypeOf V Is Double OrElse TypeOf V Is Single Then
                P(C, Convert.ToDouble(V, Inv))
            ElseIf TypeOf V Is Byte() Then
                P(C, BitConverter.ToString(DirectCast(V, Byte())).Replace("-", ""))
            Else
                P(C, If(V Is Nothing, "", Convert.ToString(V, Inv)))
            End If
        End Sub

        ' ============================== reading ==============================

        Private Structure Pair
            Friend Code As Integer
            Friend Value As String
            Friend ReadOnly Property D As Double
                Get
                    Return Double.Parse(Value.Trim(), NumberStyles.Float, Inv)
                End Get
            End Property
            Friend ReadOnly Property I As Integer
                Get
                    Return CInt(Long.Parse(Value.Trim(), NumberStyles.Integer, Inv))
                End Get
            End Property
        End Structure

        Private _pairs As List(Of Pair)
        Private _pos As Integer
        ''' <summary>Handles of the file to the objects made from them.</summary>
        Private ReadOnly _byHandle As New Dictionary(Of String, DBObject)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly _fixups As New List(Of Action)

        Friend Shared Sub Read(db As Database, fileName As String)
            Dim Pairs As New List(Of Pair)
            Dim Lines As String() = File.ReadAllLines(fileName)
            For K As Integer = 0 To Lines.Length - 2 Step 2
                Dim Code As Integer
                ' Only ASCII DXF is read here: every even-numbered line must parse as an integer
                ' group code, so a binary DXF fails on its first line with InvalidInput. AutoCAD's
                ' DXF input also accepts binary DXF.
                If Not Integer.TryParse(Lines(K).Trim(), Code) Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput, "Not a drawing file the stand-in reads: " & fileName)
                Pairs.Add(New Pair With {.Code = Code, .Value = Lines(K + 1)})
            Next
            Dim F As New DxfFile(Nothing, db)
            F._pairs = Pairs
            F.ReadAll()
        End Sub

        Private ReadOnly Property Cur As Pair
            Get
                Return _pairs(_pos)
            End Get
        End Property

        ''' <summary>The group codes of one record (up to the next 0).</summary>
        Private Function Record() As List(Of Pair)
            Dim L As New List(Of Pair) From {Cur}
            _pos += 1
            While _pos < _pairs.Count AndAlso Cur.Code <> 0
                L.Add(Cur)
                _pos += 1
            End While
            Return L
        End Function

        Private Sub ReadAll()
            While _pos < _pairs.Count
                If Cur.Code = 0 AndAlso Cur.Value = "SECTION" Then
                    _pos += 1
                    Dim Name As String = Cur.Value
                    _pos += 1
                    Select Case Name
                        Case "HEADER" : ReadHeader()
                        Case "TABLES" : ReadTables()
                        Case "BLOCKS" : ReadBlocks()
                        Case "ENTITIES" : ReadEntities(DirectCast(Db.ModelSpaceId.Slot.Obj, BlockTableRecord), "ENDSEC")
                        Case "OBJECTS" : ReadObjects()
                        Case Else : SkipTo("ENDSEC")
                    End Select
                End If
                _pos += 1
            End While
            For Each Fx As Action In _fixups
                Fx()
            Next
        End Sub

        Private Sub SkipTo(marker As String)
            While _pos < _pairs.Count AndAlso Not (Cur.Code = 0 AndAlso Cur.Value = marker)
                _pos += 1
            End While
        End Sub

        Private Sub ReadHeader()
            While _pos < _pairs.Count AndAlso Not (Cur.Code = 0 AndAlso Cur.Value = "ENDSEC")
                If Cur.Code = 9 Then
                    Dim Var As String = Cur.Value
                    _pos += 1
                    Dim Vals As New List(Of Pair)
                    While _pos < _pairs.Count AndAlso Cur.Code <> 9 AndAlso Cur.Code <> 0
                        Vals.Add(Cur)
                        _pos += 1
                    End While
                    If Vals.Count = 0 Then Continue While
                    Try
                        ' Only the header variables listed below are taken from the file, and any
                        ' other variable is skipped. AutoCAD's DXF input applies every header
                        ' variable it recognises.
                        Select Case Var
                            Case "$INSUNITS" : Db.Insunits = CType(Vals(0).I, UnitsValue)
                            Case "$LUNITS" : Db.Lunits = Vals(0).I
                            Case "$LUPREC" : Db.Luprec = Vals(0).I
                            Case "$TEXTSIZE" : Db.Textsize = Vals(0).D
                            Case "$PDMODE" : Db.Pdmode = Vals(0).I
                            Case "$PDSIZE" : Db.Pdsize = Vals(0).D
                            Case "$LTSCALE" : Db.Ltscale = Vals(0).D
                            Case "$DIMSCALE" : Db.Dimscale = Vals(0).D
                            Case "$EXTMIN" : Db.Extmin = New Point3d(Vals(0).D, Vals(1).D, Vals(2).D)
                            Case "$EXTMAX" : Db.Extmax = New Point3d(Vals(0).D, Vals(1).D, Vals(2).D)
                            Case "$CLAYER"
                                Dim Name As String = Vals(0).Value
                                _fixups.Add(Sub()
                                                Dim S As IdSlot = DirectCast(Db.LayerTableSlot.Obj, SymbolTable).Find(Name)
                                                If S IsNot Nothing Then Db.Clayer = New ObjectId(S)
                                            End Sub)
                        End Select
                    Catch ex As FormatException
                    End Try
                Else
                    _pos += 1
                End If
            End While
        End Sub

        Private Shared Function Val(rec As List(Of Pair), code As Integer, Optional def As String = Nothing) As String
            For Each Pr As Pair In rec
                If Pr.Code = code Then Return Pr.Value
            Next
            Return def
        End Function
        Private Shared Function Num(rec As List(Of Pair), code As Integer, Optional def As Double = 0) As Double
            Dim S As String = Val(rec, code)
            If S Is Nothing Then Return def
            Return Double.Parse(S.Trim(), NumberStyles.Float, Inv)
        End Function
        Private Shared Function Int(rec As List(Of Pair), code As Integer, Optional def As Integer = 0) As Integer
            Dim S As String = Val(rec, code)
            If S Is Nothing Then Return def
            Return CInt(Long.Parse(S.Trim(), NumberStyles.Integer, Inv))
        End Function
        Private Shared Function PointOf(rec As List(Of Pair), code As Integer) As Point3d
            Return New Point3d(Num(rec, code), Num(rec, code + 10), Num(rec, code + 20))
        End Function
        Private Shared Function NormalOf(rec As List(Of Pair)) As Vector3d
            If Val(rec, 210) Is Nothing Then Return Vector3d.ZAxis
            Return New Vector3d(Num(rec, 210), Num(rec, 220), Num(rec, 230, 1)).GetNormal()
        End Function

        Private Sub ReadTables()
            While _pos < _pairs.Count AndAlso Not (Cur.Code = 0 AndAlso Cur.Value = "ENDSEC")
                If Cur.Code = 0 AndAlso Cur.Value <> "TABLE" AndAlso Cur.Value <> "ENDTAB" Then
                    Dim Rec As List(Of Pair) = Record()
                    ReadTableRecord(Rec)
                Else
                    _pos += 1
                End If
            End While
        End Sub

        Private Sub ReadTableRecord(rec As List(Of Pair))
            Dim Name As String = Val(rec, 2, "")
            Select Case rec(0).Value
                Case "LAYER"
                    Dim Table As SymbolTable = DirectCast(Db.LayerTableSlot.Obj, SymbolTable)
                    Dim S As IdSlot = Table.Find(Name)
                    Dim L As LayerTableRecord
                    If S Is Nothing Then
                        L = New LayerTableRecord() With {.Name = Name}
                        Table.Add(L)
                    Else
                        L = DirectCast(S.Obj, LayerTableRecord)
                    End If
                    Dim Ci As Integer = Int(rec, 62, 7)
                    L.IsOff = Ci < 0
                    If Val(rec, 420) IsNot Nothing Then
                        Dim Rgb As Integer = Int(rec, 420)
                        L.Color = Color.FromRgb(CByte((Rgb >> 16) And 255), CByte((Rgb >> 8) And 255), CByte(Rgb And 255))
                    Else
                        L.Color = Color.FromColorIndex(ColorMethod.ByAci, CShort(Math.Max(1, Math.Abs(Ci))))
                    End If
                    Dim Flags As Integer = Int(rec, 70)
                    L.IsFrozen = (Flags And 1) <> 0
                    L.IsLocked = (Flags And 4) <> 0
                    L.IsPlottable = Int(rec, 290, 1) <> 0
                    L.LineWeight = CType(Int(rec, 370, -3), LineWeight)
                    Dim Lt As String = Val(rec, 6, "Continuous")
                    _fixups.Insert(0, Sub() L.LinetypeSlot = If(DirectCast(Db.LinetypeTableSlot.Obj, SymbolTable).Find(Lt), L.LinetypeSlot))
                    ApplyXData(L, rec)
                Case "LTYPE"
                    Dim Table As SymbolTable = DirectCast(Db.LinetypeTableSlot.Obj, SymbolTable)
                    If Table.Has(Name) Then Return
                    Dim L As New LinetypeTableRecord() With {.Name = Name, .AsciiDescription = Val(rec, 3, ""), .PatternLength = Num(rec, 40)}
                    For Each Pr As Pair In rec
                        If Pr.Code = 49 Then
                            L.NumDashes += 1
                            L.SetDashLengthAt(L.NumDashes - 1, Pr.D)
                        End If
                    Next
                    Table.Add(L)
                Case "STYLE"
                    If Name = "" Then Return
                    Dim Table As SymbolTable = DirectCast(Db.TextStyleTableSlot.Obj, SymbolTable)
                    Dim S As IdSlot = Table.Find(Name)
                    Dim T As TextStyleTableRecord
                    If S Is Nothing Then
                        T = New TextStyleTableRecord() With {.Name = Name}
                        Table.Add(T)
                    Else
                        T = DirectCast(S.Obj, TextStyleTableRecord)
                    End If
                    T.TextSize = Num(rec, 40)
                    T.XScale = Num(rec, 41, 1)
                    T.ObliquingAngle = Num(rec, 50) * Math.PI / 180
                    T.FileName = Val(rec, 3, "txt")
                    T.BigFontFileName = Val(rec, 4, "")
                Case "APPID"
                    Dim Table As SymbolTable = DirectCast(Db.RegAppTableSlot.Obj, SymbolTable)
                    If Not Table.Has(Name) Then Table.Add(New RegAppTableRecord() With {.Name = Name})
            End Select
        End Sub

        Private Sub ReadBlocks()
            While _pos < _pairs.Count AndAlso Not (Cur.Code = 0 AndAlso Cur.Value = "ENDSEC")
                If Cur.Code = 0 AndAlso Cur.Value = "BLOCK" Then
                    Dim Rec As List(Of Pair) = Record()
                    Dim Name As String = Val(Rec, 2, "")
                    Dim Table As BlockTable = DirectCast(Db.BlockTableSlot.Obj, BlockTable)
                    Dim S As IdSlot = Table.Find(Name)
                    Dim B As BlockTableRecord
                    If S IsNot Nothing Then
                        B = DirectCast(S.Obj, BlockTableRecord)
                    Else
                        B = New BlockTableRecord() With {.Name = Name}
                        B.Comments = Val(Rec, 4, "")
                        Table.Add(B)
                        If Name.StartsWith("*") Then B.Name = Name
                    End If
                    B.Origin = PointOf(Rec, 10)
                    ReadEntities(B, "ENDBLK")
                    _pos += 1
                Else
                    _pos += 1
                End If
            End While
        End Sub

        Private Sub ReadEntities(owner As BlockTableRecord, stopAt As String)
            While _pos < _pairs.Count AndAlso Not (Cur.Code = 0 AndAlso (Cur.Value = stopAt OrElse Cur.Value = "ENDSEC"))
                If Cur.Code <> 0 Then
                    _pos += 1
                    Continue While
                End If
                Dim Rec As List(Of Pair) = Record()
                Dim E As Entity = MakeEntity(Rec)
                If E Is Nothing Then Continue While
                ApplyCommon(E, Rec)
                AppendKeepingHandle(owner, E, Val(Rec, 5))
                ApplyXData(E, Rec)
                AfterAppend(E, Rec)
            End While
        End Sub

        Private Sub AppendKeepingHandle(owner As BlockTableRecord, e As Entity, handle As String)
            Dim Hv As Long = 0
            If handle IsNot Nothing Then Long.TryParse(handle, NumberStyles.HexNumber, Inv, Hv)
            e.ApplyDefaults(Db)
            e.OwnerSlot = owner.Slot
            Db.HookWithHandle(e, Hv)
            owner.Entities.Add(e.Slot)
            e.OnAppended()
            If handle IsNot Nothing Then _byHandle(handle) = e
        End Sub

        Private Sub ApplyCommon(e As Entity, rec As List(Of Pair))
            Dim Layer As String = Val(rec, 8, "0")
            Dim Layers As SymbolTable = DirectCast(Db.LayerTableSlot.Obj, SymbolTable)
            If Not Layers.Has(Layer) Then Layers.Add(New LayerTableRecord() With {.Name = Layer, .LinetypeObjectId = Db.ContinuousLinetype})
            e.Layer = Layer
            Dim Lt As String = Val(rec, 6)
            If Lt IsNot Nothing AndAlso DirectCast(Db.LinetypeTableSlot.Obj, SymbolTable).Has(Lt) Then e.Linetype = Lt
            If Val(rec, 420) IsNot Nothing Then
                Dim Rgb As Integer = Int(rec, 420)
                e.Color = Color.FromRgb(CByte((Rgb >> 16) And 255), CByte((Rgb >> 8) And 255), CByte(Rgb And 255))
            ElseIf Val(rec, 62) IsNot Nothing Then
                e.ColorIndex = Int(rec, 62)
            End If
            If Val(rec, 370) IsNot Nothing Then e.LineWeight = CType(Int(rec, 370), LineWeight)
            If Val(rec, 48) IsNot Nothing Then e.LinetypeScale = Num(rec, 48)
            If Int(rec, 60) = 1 Then e.Visible = False
        End Sub

        ''' <summary>Xdata (from the first 1001 on) and the extension dictionary's handle.</summary>
        Private Sub ApplyXData(o As DBObject, rec As List(Of Pair))
            Dim Start As Integer = rec.FindIndex(Function(p) p.Code = 1001)
            If Start >= 0 Then
                Dim Apps As SymbolTable = DirectCast(Db.RegAppTableSlot.Obj, SymbolTable)
                Dim Rb As New ResultBuffer()
                Dim K As Integer = Start
                While K < rec.Count
                    Dim Pr As Pair = rec(K)
                    Select Case Pr.Code
                        Case 1001
                            If Not Apps.Has(Pr.Value) Then Apps.Add(New RegAppTableRecord() With {.Name = Pr.Value})
                            Rb.Add(New TypedValue(Pr.Code, Pr.Value))
                        Case 1010 To 1013
                            Dim Y As Double = If(K + 1 < rec.Count AndAlso rec(K + 1).Code = Pr.Code + 10, rec(K + 1).D, 0)
                            Dim Z As Double = If(K + 2 < rec.Count AndAlso rec(K + 2).Code = Pr.Code + 20, rec(K + 2).D, 0)
                            Rb.Add(New TypedValue(Pr.Code, New Point3d(Pr.D, Y, Z)))
                            K += 2
                        Case 1040 To 1042
                            Rb.Add(New TypedValue(Pr.Code, Pr.D))
                        Case 1070
                            Rb.Add(New TypedValue(Pr.Code, CShort(Pr.I)))
                        Case 1071
                            Rb.Add(New TypedValue(Pr.Code, Pr.I))
                        Case 1004
                            Dim Hex As String = Pr.Value.Trim()
                            Dim B(Hex.Length \ 2 - 1) As Byte
                            For J As Integer = 0 To B.Length - 1
                                B(J) = Convert.ToByte(Hex.Substring(J * 2, 2), 16)
                            Next
                            Rb.Add(New TypedValue(Pr.Code, B))
                        Case Else
                            If Pr.Code >= 1000 Then Rb.Add(New TypedValue(Pr.Code, Pr.Value))
                    End Select
                    K += 1
                End While
                o.XData = Rb
            End If
            Dim XDict As Integer = rec.FindIndex(Function(p) p.Code = 102 AndAlso p.Value = "{ACAD_XDICTIONARY")
            If XDict >= 0 AndAlso XDict + 1 < rec.Count Then
                Dim Hd As String = rec(XDict + 1).Value
                _fixups.Add(Sub()
                                Dim D As DBObject = Nothing
                                If _byHandle.TryGetValue(Hd, D) Then
                                    o.ExtDictSlot = D.Slot
                                    D.OwnerSlot = o.Slot
                                End If
                            End Sub)
            End If
        End Sub

        Private Function MakeEntity(rec As List(Of Pair)) As Entity
            Select Case rec(0).Value
                Case "LINE"
                    Return New Line(PointOf(rec, 10), PointOf(rec, 11))
                Case "CIRCLE"
                    Dim N As Vector3d = NormalOf(rec)
                    Return New Circle(FromOcs(PointOf(rec, 10), N), N, Num(rec, 40))
                Case "ARC"
                    Dim N As Vector3d = NormalOf(rec)
                    Return New Arc(FromOcs(PointOf(rec, 10), N), N, Num(rec, 40), Num(rec, 50) * Math.PI / 180, Num(rec, 51) * Math.PI / 180)
                Case "ELLIPSE"
                    ' The start and end parameters (41 and 42) are not read, so every ellipse
                    ' comes back as a full 0 to 2π ellipse even though they are written out.
                    ' AutoCAD's DXF input keeps a partial ellipse's parameters.
                    Dim El As New Ellipse(PointOf(rec, 10), NormalOf(rec), New Vector3d(Num(rec, 11), Num(rec, 21), Num(rec, 31)), Num(rec, 40, 1), 0, 2 * Math.PI)
                    Return El
                Case "SPLINE"
                    Dim Fit As New Point3dCollection(), Ctl As New Point3dCollection()
                    ' Knot values and weights are neither written nor read here, and the closed
                    ' flag (70) is not restored. AutoCAD's SPLINE records carry knots (40) and
                    ' weights (41), and its DXF input rebuilds the spline from them.
                    For K As Integer = 0 To rec.Count - 1
                        If rec(K).Code = 11 Then Fit.Add(New Point3d(rec(K).D, rec(K + 1).D, If(rec(K + 2).Code = 31, rec(K + 2).D, 0)))
                        If rec(K).Code = 10 Then Ctl.Add(New Point3d(rec(K).D, rec(K + 1).D, If(rec(K + 2).Code = 30, rec(K + 2).D, 0)))
                    Next
                    Return New Spline(If(Fit.Count > 0, Fit, Ctl), Int(rec, 71, 3) + 1, 0)
                Case "LWPOLYLINE"
                    Dim Pl As New Polyline()
                    Dim I As Integer = -1
                    For K As Integer = 0 To rec.Count - 1
                        Select Case rec(K).Code
                            Case 10
                                I += 1
                                Pl.AddVertexAt(I, New Point2d(rec(K).D, rec(K + 1).D), 0, 0, 0)
                            Case 40 : If I >= 0 Then Pl.SetStartWidthAt(I, rec(K).D)
                            Case 41 : If I >= 0 Then Pl.SetEndWidthAt(I, rec(K).D)
                            Case 42 : If I >= 0 Then Pl.SetBulgeAt(I, rec(K).D)
                        End Select
                    Next
                    Pl.Closed = (Int(rec, 70) And 1) <> 0
                    Pl.Plinegen = (Int(rec, 70) And 128) <> 0
                    Pl.Elevation = Num(rec, 38)
                    Pl.Normal = NormalOf(rec)
                    Return Pl
                Case "POLYLINE"
                    Return ReadPolyline(rec)
                Case "POINT"
                    Return New DBPoint(PointOf(rec, 10))
                Case "TEXT", "ATTDEF"
                    Dim T As DBText
                    If rec(0).Value = "ATTDEF" Then
                        Dim A As New AttributeDefinition() With {.Tag = Val(rec, 2, ""), .Prompt = Val(rec, 3, "")}
                        Dim F As Integer = Int(rec, 70)
                        A.Invisible = (F And 1) <> 0 : A.Constant = (F And 2) <> 0 : A.Verifiable = (F And 4) <> 0 : A.Preset = (F And 8) <> 0
                        T = A
                    Else
                        T = New DBText()
                    End If
                    ReadTextBody(T, rec, If(rec(0).Value = "ATTDEF", 74, 73))
                    Return T
                Case "MTEXT"
                    Dim M As New MText()
                    Dim Sb As New Text.StringBuilder()
                    For Each Pr As Pair In rec
                        If Pr.Code = 3 Then Sb.Append(Pr.Value)
                    Next
                    Sb.Append(Val(rec, 1, ""))
                    M.Contents = Sb.ToString()
                    M.Location = PointOf(rec, 10)
                    M.TextHeight = Num(rec, 40, 0.2)
                    M.Width = Num(rec, 41)
                    M.Attachment = CType(Int(rec, 71, 1), AttachmentPoint)
                    M.Rotation = Num(rec, 50) * Math.PI / 180
                    SetStyle(M, Val(rec, 7))
                    Return M
                Case "INSERT"
                    Dim Name As String = Val(rec, 2, "")
                    Dim S As IdSlot = DirectCast(Db.BlockTableSlot.Obj, SymbolTable).Find(Name)
                    Dim B As New BlockReference(PointOf(rec, 10), New ObjectId(S))
                    B.ScaleFactors = New Scale3d(Num(rec, 41, 1), Num(rec, 42, 1), Num(rec, 43, 1))
                    B.Rotation = Num(rec, 50) * Math.PI / 180
                    B.Normal = NormalOf(rec)
                    If Int(rec, 66) = 1 Then
                        While _pos < _pairs.Count AndAlso Cur.Code = 0 AndAlso Cur.Value = "ATTRIB"
                            Dim Ar As List(Of Pair) = Record()
                            Dim A As New AttributeReference() With {.Tag = Val(Ar, 2, ""), .Invisible = (Int(Ar, 70) And 1) <> 0}
                            ReadTextBody(A, Ar, 74)
                            ApplyCommon(A, Ar)
                            A.OwnerSlot = Nothing
                            B.Attributes.Add(A)
                            Dim Hd As String = Val(Ar, 5)
                            Dim Ax As List(Of Pair) = Ar
                            _fixups.Insert(0, Sub()
                                                  If Hd IsNot Nothing Then _byHandle(Hd) = A
                                                  ApplyXData(A, Ax)
                                              End Sub)
                        End While
                        If _pos < _pairs.Count AndAlso Cur.Value = "SEQEND" Then Record()
                    End If
                    Return B
                Case "3DFACE"
                    Dim Hid As Integer = Int(rec, 70)
                    Return New Face(PointOf(rec, 10), PointOf(rec, 11), PointOf(rec, 12), PointOf(rec, 13), (Hid And 1) = 0, (Hid And 2) = 0, (Hid And 4) = 0, (Hid And 8) = 0)
                Case "SOLID"
                    Return New Solid(PointOf(rec, 10), PointOf(rec, 11), PointOf(rec, 12), PointOf(rec, 13))
                Case "HATCH"
                    Dim Ht As New Hatch()
                    Ht.SetHatchPattern(CType(Int(rec, 76, 1), HatchPatternType), Val(rec, 2, "SOLID"))
                    Ht.Elevation = Num(rec, 30)
                    Ht.PatternAngle = Num(rec, 52) * Math.PI / 180
                    Ht.PatternScale = Num(rec, 41, 1)
                    Dim K As Integer = 0
                    While K < rec.Count
                        If rec(K).Code = 92 Then
                            Dim Lp As New HatchLoop(CType(rec(K).I Or 2, HatchLoopTypes))
                            K += 1
                            While K < rec.Count AndAlso rec(K).Code <> 92 AndAlso rec(K).Code <> 75
                                If rec(K).Code = 10 Then
                                    Dim Bu As Double = If(K + 2 < rec.Count AndAlso rec(K + 2).Code = 42, rec(K + 2).D, 0)
                                    Lp.Polyline.Add(New BulgeVertex(New Point2d(rec(K).D, rec(K + 1).D), Bu))
                                End If
                                K += 1
                            End While
                            Ht.AppendLoop(Lp)
                        Else
                            K += 1
                        End If
                    End While
                    Return Ht
                Case "LEADER"
                    Dim Ld As New Leader() With {.HasArrowHead = Int(rec, 71, 1) <> 0}
                    For K As Integer = 0 To rec.Count - 1
                        If rec(K).Code = 10 Then Ld.AppendVertex(New Point3d(rec(K).D, rec(K + 1).D, If(rec(K + 2).Code = 30, rec(K + 2).D, 0)))
                    Next
                    Return Ld
                Case "ACAD_TABLE"
                    ' rows (91), columns (92), row heights (141), column widths (142); each cell from its 171 on: text (1), height (140), alignment (170)
                    Dim Tb As New Table() With {.Position = PointOf(rec, 10)}
                    Dim Cols As Integer = Int(rec, 92, 1), Cel As Integer = -1, Rh As Integer = 0, Cw As Integer = 0
                    Tb.SetSize(Int(rec, 91, 1), Cols)
                    For Each Pr As Pair In rec
                        Select Case Pr.Code
                            Case 141 : If Rh < Tb.NumRows Then Tb.SetRowHeight(Rh, Pr.D) : Rh += 1
                            Case 142 : If Cw < Cols Then Tb.SetColumnWidth(Cw, Pr.D) : Cw += 1
                            Case 171 : Cel += 1
                            Case 1 : If Cel >= 0 Then Tb.Cells(Cel \ Cols, Cel Mod Cols).TextString = Pr.Value
                            Case 140 : If Cel >= 0 Then Tb.Cells(Cel \ Cols, Cel Mod Cols).TextHeight = Pr.D
                            Case 170 : If Cel >= 0 Then Tb.Cells(Cel \ Cols, Cel Mod Cols).Alignment = CType(Pr.I, CellAlignment)
                        End Select
                    Next
                    Return Tb
            End Select
            Return Nothing
        End Function

        Private Sub ReadTextBody(t As DBText, rec As List(Of Pair), verticalCode As Integer)
            t.Position = PointOf(rec, 10)
            t.Height = Num(rec, 40, 0.2)
            t.TextString = Val(rec, 1, "")
            t.Rotation = Num(rec, 50) * Math.PI / 180
            t.WidthFactor = Num(rec, 41, 1)
            t.HorizontalMode = CType(Int(rec, 72), TextHorizontalMode)
            t.VerticalMode = CType(Int(rec, verticalCode), TextVerticalMode)
            If Val(rec, 11) IsNot Nothing Then t.AlignmentPoint = PointOf(rec, 11)
            SetStyle(t, Val(rec, 7))
        End Sub

        Private Sub SetStyle(e As Entity, name As String)
            If name Is Nothing Then Return
            Dim S As IdSlot = DirectCast(Db.TextStyleTableSlot.Obj, SymbolTable).Find(name)
            If S IsNot Nothing Then e.SetTextStyleOf(New ObjectId(S))
        End Sub

        ''' <summary>A POLYLINE with its VERTEX records: 3d, polyface mesh or 2d by its flags.</summary>
        Private Function ReadPolyline(rec As List(Of Pair)) As Entity
            Dim Flags As Integer = Int(rec, 70)
            Dim Verts As New List(Of List(Of Pair))
            While _pos < _pairs.Count AndAlso Cur.Code = 0 AndAlso Cur.Value = "VERTEX"
                Verts.Add(Record())
            End While
            If _pos < _pairs.Count AndAlso Cur.Value = "SEQEND" Then Record()
            Dim E As VertexPolyline
            If (Flags And 64) <> 0 Then
                Dim Pm As New PolyFaceMesh()
                For Each V As List(Of Pair) In Verts
                    Dim Vf As Integer = Int(V, 70)
                    If (Vf And 64) <> 0 Then
                        Pm.Verts.Add(New PolyFaceMeshVertex(PointOf(V, 10)))
                    Else
                        Pm.Verts.Add(New FaceRecord(CShort(Int(V, 71)), CShort(Int(V, 72)), CShort(Int(V, 73)), CShort(Int(V, 74))))
                    End If
                Next
                E = Pm
            ElseIf (Flags And 8) <> 0 Then
                Dim P3 As New Polyline3d()
                For Each V As List(Of Pair) In Verts
                    P3.Verts.Add(New PolylineVertex3d(PointOf(V, 10)))
                Next
                E = P3
            Else
                Dim P2 As New Polyline2d()
                P2.Elevation = Num(rec, 30)
                P2.Normal = NormalOf(rec)
                For Each V As List(Of Pair) In Verts
                    Dim Q As Point3d = PointOf(V, 10)
                    P2.Verts.Add(New Vertex2d(New Point3d(Q.X, Q.Y, P2.Elevation), Num(V, 42), Num(V, 40), Num(V, 41), 0))
                Next
                E = P2
            End If
            E.Closed = (Flags And 1) <> 0
            Dim Layer As String = Val(rec, 8, "0")
            ' Every vertex is put on layer "0" whatever layer its VERTEX record names. AutoCAD's
            ' DXF input keeps each vertex's own layer.
            For Each V As Vertex In E.Verts
                V.Layer = "0"
            Next
            Return E
        End Function

        Private Sub AfterAppend(e As Entity, rec As List(Of Pair))
            Dim Br As BlockReference = TryCast(e, BlockReference)
            If Br IsNot Nothing Then
                For Each A As AttributeReference In Br.Attributes
                    A.OwnerSlot = Br.Slot
                Next
            End If
        End Sub

        Private Sub ReadObjects()
            Dim First As Boolean = True
            While _pos < _pairs.Count AndAlso Not (Cur.Code = 0 AndAlso Cur.Value = "ENDSEC")
                If Cur.Code <> 0 Then
                    _pos += 1
                    Continue While
                End If
                Dim Rec As List(Of Pair) = Record()
                Dim Hd As String = Val(Rec, 5)
                Select Case Rec(0).Value
                    Case "DICTIONARY"
                        Dim D As DBDictionary
                        If First Then
                            D = DirectCast(Db.NodSlot.Obj, DBDictionary)
                        Else
                            D = New DBDictionary()
                            Db.Hook(D)
                        End If
                        First = False
                        If Hd IsNot Nothing Then _byHandle(Hd) = D
                        Dim Keys As New List(Of KeyValuePair(Of String, String))
                        For K As Integer = 0 To Rec.Count - 2
                            If Rec(K).Code = 3 AndAlso (Rec(K + 1).Code = 350 OrElse Rec(K + 1).Code = 360) Then Keys.Add(New KeyValuePair(Of String, String)(Rec(K).Value, Rec(K + 1).Value))
                        Next
                        Dim Dd As DBDictionary = D
                        _fixups.Insert(0, Sub()
                                              For Each Kv As KeyValuePair(Of String, String) In Keys
                                                  Dim O As DBObject = Nothing
                                                  If Not _byHandle.TryGetValue(Kv.Value, O) Then Continue For
                                                  Dim At As Integer = Dd.Entries.FindIndex(Function(x) String.Equals(x.Key, Kv.Key, StringComparison.OrdinalIgnoreCase))
                                                  If At >= 0 Then
                                                      ' a default dictionary of the new drawing takes the file's entries
                                                      Dim Old As DBDictionary = TryCast(Dd.Entries(At).Value.Obj, DBDictionary)
                                                      Dim Nw As DBDictionary = TryCast(O, DBDictionary)
                                                      If Old IsNot Nothing AndAlso Nw IsNot Nothing Then
                                                          For Each En As KeyValuePair(Of String, IdSlot) In Nw.Entries
                                                              If Not Old.Entries.Any(Function(x) String.Equals(x.Key, En.Key, StringComparison.OrdinalIgnoreCase)) Then
                                                                  Old.Entries.Add(En)
                                                                  En.Value.Obj.OwnerSlot = Old.Slot
                                                              End If
                                                          Next
                                                          Nw.Entries.Clear()
                                                          Db.Unhook(Nw.Slot)
                                                          Continue For
                                                      End If
                                                      Continue For
                                                  End If
                                                  Dd.Entries.Add(New KeyValuePair(Of String, IdSlot)(Kv.Key, O.Slot))
                                                  O.OwnerSlot = Dd.Slot
                                                  If TypeOf O Is Group Then DirectCast(O, Group).GroupName = Kv.Key
                                              Next
                                          End Sub)
                        ApplyXData(D, Rec)
                    Case "XRECORD"
                        Dim X As New Xrecord()
                        Db.Hook(X)
                        If Hd IsNot Nothing Then _byHandle(Hd) = X
                        Dim Rb As New ResultBuffer()
                        Dim K As Integer = 1
                        While K < Rec.Count
                            Dim C As Integer = Rec(K).Code
                            If C = 5 OrElse C = 330 OrElse C = 100 OrElse C = 102 OrElse C = 280 AndAlso Rb.AsArray().Length = 0 Then
                                K += 1
                                Continue While
                            End If
                            If (C >= 10 AndAlso C <= 18) OrElse (C >= 110 AndAlso C <= 112) OrElse (C >= 1010 AndAlso C <= 1013) Then
                                Dim Y As Double = If(K + 1 < Rec.Count AndAlso Rec(K + 1).Code = C + 10, Rec(K + 1).D, 0)
                                Dim Z As Double = If(K + 2 < Rec.Count AndAlso Rec(K + 2).Code = C + 20, Rec(K + 2).D, 0)
                                Rb.Add(New TypedValue(C, New Point3d(Rec(K).D, Y, Z)))
                                K += If(K + 2 < Rec.Count AndAlso Rec(K + 2).Code = C + 20, 3, 2)
                                Continue While
                            End If
                            Rb.Add(New TypedValue(C, ValueOf(C, Rec(K).Value)))
                            K += 1
                        End While
                        X.Data = Rb
                    Case "FIELD"
                        ' a field of the object its owner handle (330) names; its code in 2, the rest of a long one in 3
                        Dim Fd As New Field(Val(Rec, 2, "") & String.Concat(Rec.Where(Function(p) p.Code = 3).Select(Function(p) p.Value)), True)
                        Db.Hook(Fd)
                        Dim Own As DBObject = Nothing
                        If _byHandle.TryGetValue(Val(Rec, 330, ""), Own) Then Own.FieldSlot = Fd.Slot : Fd.OwnerSlot = Own.Slot
                    Case "BLOCKROTATIONPARAMETER", "BLOCKLINEARPARAMETER", "BLOCKPOINTPARAMETER"
                        ' a dynamic property the drawing declares, by its name (305), for when it is inserted as a block; a point gives X and Y
                        Dim Nm As String = Val(Rec, 305, "")
                        Dim Model As BlockTableRecord = DirectCast(Db.ModelSpaceId.Slot.Obj, BlockTableRecord)
                        If Rec(0).Value = "BLOCKPOINTPARAMETER" Then Model.DynamicNames.AddRange({Nm & " X", Nm & " Y"}) Else Model.DynamicNames.Add(Nm)
                    Case "GROUP"
                        Dim G As New Group(Val(Rec, 300, ""), Int(Rec, 71, 1) <> 0)
                        Db.Hook(G)
                        If Hd IsNot Nothing Then _byHandle(Hd) = G
                        Dim Members As List(Of String) = Rec.Where(Function(p) p.Code = 340).Select(Function(p) p.Value).ToList()
                        _fixups.Add(Sub()
                                        For Each M As String In Members
                                            Dim O As DBObject = Nothing
                                            If _byHandle.TryGetValue(M, O) Then G.Members.Add(O.Slot)
                                        Next
                                    End Sub)
                        ApplyXData(G, Rec)
                End Select
            End While
        End Sub

        ''' <summary>A group code's value in the type the code stands for.</summary>
        Private Function ValueOf(code As Integer, s As String) As Object
            Dim T As String = s.Trim()
            Select Case code
                Case 10 To 59, 110 To 149, 210 To 239, 460 To 469, 1010 To 1059
                    Return Double.Parse(T, NumberStyles.Float, Inv)
                Case 60 To 79, 170 To 179, 270 To 289, 370 To 389, 400 To 409, 1060 To 1070
                    Return Short.Parse(T, Inv)
                Case 90 To 99, 420 To 429, 440 To 459, 1071
                    Return Integer.Parse(T, Inv)
                Case 160 To 169
                    Return Long.Parse(T, Inv)
                Case 290 To 299
                    Return T = "1"
                Case 330 To 369, 390 To 399
                    Dim Hd As String = T
                    Dim O As DBObject = Nothing
                    If _byHandle.TryGetValue(Hd, O) Then Return O.ObjectId
                    Dim Hv As Long
                    If Long.TryParse(Hd, NumberStyles.HexNumber, Inv, Hv) Then
                        Dim Id As ObjectId
                        If Db.TryGetObjectId(New Handle(Hv), Id) Then Return Id
                    End If
                    Return ObjectId.Null
                Case Else
                    Return s
            End Select
        End Function

    End Class

End Namespace
