Imports System.Runtime.CompilerServices
Imports System.Windows.Forms

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp

''' <summary>
''' The forms of the SupExt helpers that the files call unqualified or as extension methods.
''' The helper classes (SupExtPoint3d, SupExtEntity, SupExtCurve, ...) share many member names
''' (Points, Encloses, IsValid, ...), and Visual Basic finds an unqualified name in one module
''' only, so their members stay in the classes and each name the files call bare is gathered here
''' once, with all its overloads handing on to the class that does the work.
''' </summary>
Public Module SupExtensions

#Region "Points"

    ''' <summary>
    ''' Both To2D forms share one name here, and the receiver's type (a point or a box) picks the
    ''' class that does the work.
    ''' </summary>
    <Extension()> Public Function To2D(ByVal UsePnt As Point3d) As Point2d
        Return SupExtPoint3d.To2D(UsePnt)
    End Function

    <Extension()> Public Function To2D(ByVal UseExt As Extents3d) As Extents2d
        Return SupExtExtents3d.To2D(UseExt)
    End Function

    ''' <summary>
    ''' UseElv defaults to 0, so a bare To3D call puts the point at elevation zero.
    ''' </summary>
    <Extension()> Public Function To3D(ByVal UsePnt As Point2d, Optional ByVal UseElv As Double = 0) As Point3d
        Return SupExtPoint2d.To3D(UsePnt, UseElv)
    End Function

    <Extension()> Public Function Rounded(ByVal UsePnt As Point3d, ByVal NumDec As Integer) As Point3d
        Return SupExtPoint3d.Rounded(UsePnt, NumDec)
    End Function

    <Extension()> Public Function Rounded(ByVal UsePnt As Point2d, ByVal NumDec As Integer) As Point2d
        Return SupExtPoint2d.Rounded(UsePnt, NumDec)
    End Function

    <Extension()> Public Function HalfWayTo(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As Point3d
        Return SupExtPoint3d.HalfWayTo(BegPnt, EndPnt)
    End Function

    ''' <summary>
    ''' Use3D is not optional here, so every caller has to say whether Z counts in the distance.
    ''' </summary>
    <Extension()> Public Function DistanceTo(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal Use3D As Boolean) As Double
        Return SupExtPoint3d.DistanceTo(BegPnt, EndPnt, Use3D)
    End Function

    <Extension()> Public Function FuzzEquals(ByVal PntOne As Point3d, ByVal PntTwo As Point3d, ByVal UseXY As Boolean) As Boolean
        Return SupExtPoint3d.FuzzEquals(PntOne, PntTwo, UseXY)
    End Function

    ''' <summary>
    ''' ByRef on the receiver matters because Point3d is a structure. With ByVal the helper would
    ''' change only a copy, while with ByRef a call on a local variable changes that variable.
    ''' Called on a property or another expression that is not a variable, Visual Basic passes a
    ''' temporary, and the change is lost.
    ''' </summary>
    <Extension()> Public Sub SetElevAbsolute(ByRef UsePnt As Point3d, ByVal NewElv As Double)
        SupExtPoint3d.SetElevAbsolute(UsePnt, NewElv)
    End Sub

    <Extension()> Public Function ToStringXY(ByVal UsePnt As Point3d, ByVal NumFmt As String) As String
        Return SupExtPoint3d.ToStringXY(UsePnt, NumFmt)
    End Function

    <Extension()> Public Function ToStringXYZ(ByVal UsePnt As Point3d, ByVal NumFmt As String) As String
        Return SupExtPoint3d.ToStringXYZ(UsePnt, NumFmt)
    End Function

    <Extension()> Public Function ToStringYX(ByVal UsePnt As Point3d) As String
        Return SupExtPoint3d.ToStringYX(UsePnt)
    End Function

    ''' <summary>
    ''' Not marked as an extension, so it is called as Str2P3D(text, order), never as a method of a
    ''' string.
    ''' </summary>
    Public Function Str2P3D(ByVal PntStr As String, ByVal AxsOrd As String) As Point3d
        Return SupExtPoint3d.Str2P3D(PntStr, AxsOrd)
    End Function

#End Region

#Region "Lists of points"

    ''' <summary>
    ''' This overload takes the class's own CentroidMethod. A second Centroid further down takes
    ''' this module's copy of that enum.
    ''' </summary>
    <Extension()> Public Function Centroid(ByVal PntLst As IList(Of Point3d), ByVal UseMet As SupExtPoint3d.CentroidMethod) As Point3d
        Return SupExtPoint3d.Centroid(PntLst, UseMet)
    End Function

    ''' <summary>
    ''' OnEdge is optional here, but IncEdg in the Extents3d overload below is not, so a call on a
    ''' box has to give it.
    ''' </summary>
    <Extension()> Public Function Encloses(ByVal PntLst As IList(Of Point3d), ByVal ChkPnt As Point3d, Optional ByVal OnEdge As Boolean = False) As Boolean
        Return SupExtPoint3d.Encloses(PntLst, ChkPnt, OnEdge)
    End Function

    <Extension()> Public Function Encloses(ByVal UseExt As Extents3d, ByVal ChkPnt As Point3d, ByVal IncEdg As Boolean) As Boolean
        Return SupExtExtents3d.Encloses(UseExt, ChkPnt, IncEdg)
    End Function

    <Extension()> Public Function Closed(ByVal PntLst As IList(Of Point3d), ByVal AddEnd As Boolean, ByVal TolVal As Double) As List(Of Point3d)
        Return SupExtPoint3d.Closed(PntLst, AddEnd, TolVal)
    End Function

    <Extension()> Public Function Clockwise(ByVal PntLst As IList(Of Point3d)) As Boolean
        Return SupExtPoint3d.Clockwise(PntLst)
    End Function

    ''' <summary>Removes repeated points and leaves the rest ordered by X, then Y (Compare3dByXY), ready for BinarySearch.</summary>
    <Extension()> Public Sub PurgeDups(ByVal PntLst As List(Of Point3d), Optional ByVal Use3D As Boolean = False)
        ' Duplicates go first, with Use3D choosing whether Z counts. The sort then uses
        ' Compare3dByXY, and a later BinarySearch on the list has to use that same comparer,
        ' because under any other order its result means nothing.
        SupExtPoint3d.PurgeDups(PntLst, Use3D)
        PntLst.Sort(New Compare3dByXY)
    End Sub

    <Extension()> Public Function Extents(ByVal PntLst As IEnumerable(Of Point3d)) As Extents3d
        Return SupExtPoint3d.Extents(PntLst)
    End Function

    <Extension()> Public Sub SortByDist(ByVal PntLst As List(Of Point3d), ByVal BasPnt As Point3d)
        SupExtPoint3d.SortByDist(PntLst, BasPnt)
    End Sub

    <Extension()> Public Sub SortOrdered(ByVal PntLst As List(Of Point3d))
        SupExtPoint3d.SortOrdered(PntLst)
    End Sub

    ''' <summary>
    ''' Not an extension, so it is called as PurgeZero(list) and works on the caller's list in
    ''' place.
    ''' </summary>
    Public Sub PurgeZero(ByVal PntLst As List(Of Point3d))
        SupExtPoint3d.PurgeZero(PntLst)
    End Sub

    <Extension()> Public Function ToPolyline(ByVal PntLst As IList(Of Point3d)) As Polyline
        Return SupExtPoint3d.ToPolyline(PntLst)
    End Function

    ''' <summary>Adds the point when the list holds no equal point (within the tolerance).</summary>
    Public Sub CheckAdd(ByVal PntLst As IList(Of Point3d), ByVal NewPnt As Point3d)
        ' A list of points resolves to this overload rather than the generic one below, since
        ' Visual Basic prefers the less generic candidate. The check for points therefore goes
        ' through SupExtPoint3d and its tolerance instead of exact equality.
        SupExtPoint3d.CheckAdd(PntLst, NewPnt)
    End Sub

    ''' <summary>Adds the id when the collection does not hold it yet.</summary>
    Public Sub CheckAdd(ByVal OidCol As ObjectIdCollection, ByVal NewOid As ObjectId)
        SupExtObjectId.CheckAdd(OidCol, NewOid)
    End Sub

    ''' <summary>Adds the item when the list does not hold it yet (ids, texts, ...).</summary>
    Public Sub CheckAdd(Of TItm)(ByVal ItmLst As IList(Of TItm), ByVal NewItm As TItm)
        ' Contains uses the item type's default equality and scans the whole list, so adding n
        ' items one by one costs on the order of n squared comparisons.
        If Not ItmLst.Contains(NewItm) Then ItmLst.Add(NewItm)
    End Sub

    ''' <summary>Adds the text to the combo box's items unless it is there already.</summary>
    Public Sub CheckAdd(ByVal ItmBox As ComboBox, ByVal NewItm As String)
        GenForms.CheckAdd(ItmBox, NewItm)
    End Sub

#End Region

#Region "Extents"

    <Extension()> Public Function Points2D(ByVal UseExt As Extents3d) As List(Of Point3d)
        Return SupExtExtents3d.Points2D(UseExt)
    End Function

    ''' <summary>
    ''' As with SetElevAbsolute, Extents3d is a structure, so ByRef is what lets the new Z bound
    ''' reach the caller's variable.
    ''' </summary>
    <Extension()> Public Sub SetMinZ(ByRef UseExt As Extents3d, ByVal MinElv As Double)
        SupExtExtents3d.SetMinZ(UseExt, MinElv)
    End Sub

    <Extension()> Public Sub SetMaxZ(ByRef UseExt As Extents3d, ByVal MaxElv As Double)
        SupExtExtents3d.SetMaxZ(UseExt, MaxElv)
    End Sub

#End Region

#Region "Curves, entities and ids"

    ''' <summary>
    ''' PointAtDist and DirectionAtPoint are plain module functions, called with the curve as the
    ''' first argument rather than as extensions.
    ''' </summary>
    Public Function PointAtDist(ByVal CrvObj As Curve, ByVal DstVal As Double, ByVal Extend As Boolean) As Point3d
        Return SupExtCurve.PointAtDist(CrvObj, DstVal, Extend)
    End Function

    Public Function DirectionAtPoint(ByVal CrvObj As Curve, ByVal ChkPnt As Point3d, ByVal TolDst As Double) As Double
        Return SupExtCurve.DirectionAtPoint(CrvObj, ChkPnt, TolDst)
    End Function

    <Extension()> Public Function Points(ByVal EntObj As Entity, ByVal ArcRes As Double) As List(Of Point3d)
        Return SupExtEntity.Points(EntObj, ArcRes)
    End Function

    <Extension()> Public Function IsClosed(ByVal EntObj As Entity) As Boolean
        Return SupExtEntity.IsClosed(EntObj)
    End Function

    <Extension()> Public Function UniquePoints(ByVal FacObj As Face) As List(Of Point3d)
        Return SupExtFace.UniquePoints(FacObj)
    End Function

    ''' <summary>
    ''' The xdata helpers accept any DBObject, not only entities, whatever the parameter is named.
    ''' </summary>
    <Extension()> Public Function XdataNames(ByVal EntObj As DBObject) As List(Of String)
        Return SupExtEntity.XdataNames(EntObj)
    End Function

    <Extension()> Public Sub XdataDelete(ByVal EntObj As DBObject, ByVal AppNam As String)
        SupExtEntity.XdataDelete(EntObj, AppNam)
    End Sub

    ''' <summary>
    ''' XdaTyp and XdaVal are ByRef, so the helper can replace the caller's arrays; the Boolean
    ''' result is handed back unchanged.
    ''' </summary>
    Public Function XdataGet(ByVal EntObj As DBObject, ByVal AppNam As String, ByRef XdaTyp() As Short, ByRef XdaVal() As Object) As Boolean
        Return SupExtEntity.XdataGet(EntObj, AppNam, XdaTyp, XdaVal)
    End Function

    ''' <summary>
    ''' XdaTyp and XdaVal are untyped ILists, so arrays or lists of any element type compile here.
    ''' Pairing them up is left to SupExtEntity.XdataSet.
    ''' </summary>
    Public Sub XdataSet(ByVal EntObj As DBObject, ByVal XdaTyp As IList, ByVal XdaVal As IList)
        SupExtEntity.XdataSet(EntObj, XdaTyp, XdaVal)
    End Sub

    <Extension()> Public Function GetAttributes(ByVal BlkRef As BlockReference) As Dictionary(Of String, String)
        Return SupExtBlockRef.GetAttributes(BlkRef)
    End Function

    <Extension()> Public Sub SetAttributes(ByVal BlkRef As BlockReference, ByVal AttDic As IDictionary(Of String, String))
        SupExtBlockRef.SetAttributes(BlkRef, AttDic)
    End Sub

    ''' <summary>
    ''' This is the attribute-reference form of FieldUpdate. SupExtText.FieldUpdate, for entities in
    ''' general, is a class member and is not gathered here.
    ''' </summary>
    Public Sub FieldUpdate(ByVal AttRef As AttributeReference, ByVal BlkOid As ObjectId)
        SupExtAttributeRef.FieldUpdate(AttRef, BlkOid)
    End Sub

    Public Function ObjMix2Oid(ByVal ObjVal As Object) As ObjectId
        Return SupExtObjectId.ObjMix2Oid(ObjVal)
    End Function

    Public Function AsString(ByVal UseOid As ObjectId) As String
        Return SupExtObjectId.AsString(UseOid)
    End Function

#End Region

#Region "Groups and dictionaries"

    Public Function GroupList() As List(Of String)
        Return SupExtGroup.GroupList()
    End Function

    Public Function GroupByName(ByVal GrpNam As String) As Group
        Return SupExtGroup.GroupByName(GrpNam)
    End Function

    Public Sub AddObjectIds(ByVal GrpObj As Group, ByVal ObjIds As IEnumerable(Of ObjectId))
        SupExtGroup.AddObjectIds(GrpObj, ObjIds)
    End Sub

    ''' <summary>
    ''' KeyArray and KeyList take only string-keyed dictionaries, while ToDictionary below takes any
    ''' key type.
    ''' </summary>
    <Extension()> Public Function KeyArray(Of TVal)(ByVal UseDic As IDictionary(Of String, TVal)) As String()
        Return SupExtDictionary.KeyArray(UseDic)
    End Function

    <Extension()> Public Function KeyList(Of TVal)(ByVal UseDic As IDictionary(Of String, TVal)) As List(Of String)
        Return SupExtDictionary.KeyList(UseDic)
    End Function

    <Extension()> Public Function ToDictionary(Of TKey, TVal)(ByVal UseDic As IDictionary(Of TKey, TVal)) As Dictionary(Of TKey, TVal)
        Return SupExtDictionary.ToDictionary(UseDic)
    End Function

    ''' <summary>
    ''' TryGetValue and TrySetValue are plain module functions, reached only as TryGetValue(dict,
    ''' key, default). A call written as dict.TryGetValue(...) always means the dictionary's own
    ''' method, which returns its value through a ByRef argument instead of taking a default.
    ''' </summary>
    Public Function TryGetValue(Of TVal)(ByVal UseDic As IDictionary(Of String, TVal), ByVal UseKey As String, ByVal DefVal As TVal) As TVal
        Return SupExtDictionary.TryGetValue(UseDic, UseKey, DefVal)
    End Function

    Public Sub TrySetValue(Of TVal)(ByVal UseDic As IDictionary(Of String, TVal), ByVal UseKey As String, ByVal NewVal As TVal)
        SupExtDictionary.TrySetValue(UseDic, UseKey, NewVal)
    End Sub

#End Region

#Region "Grids and reports"

    ''' <summary>
    ''' The SendTo names are gathered once for grids and browsers alike, and the receiver's type
    ''' picks the grid helper or SupExtWebBrowser.
    ''' </summary>
    <Extension()> Public Sub SendToBrowser(ByVal DatGrd As DataGridView)
        SupExtDataGrid.SendToBrowser(DatGrd)
    End Sub

    <Extension()> Public Sub SendToBrowser(ByVal WebWin As WebBrowser)
        SupExtWebBrowser.SendToBrowser(WebWin)
    End Sub

    <Extension()> Public Sub SendToTable(ByVal DatGrd As DataGridView)
        SupExtDataGrid.SendToTable(DatGrd)
    End Sub

    Public Sub PromptOutput(ByVal DatGrd As DataGridView)
        SupExtDataGrid.PromptOutput(DatGrd)
    End Sub

    ''' <summary>
    ''' Grid output to the clipboard goes straight to GenDataGrid. The browser form builds its text
    ''' from the report parts kept for that browser.
    ''' </summary>
    <Extension()> Public Sub SendToClipboard(ByVal DatGrd As DataGridView)
        GenDataGrid.SendToClipboard(DatGrd)
    End Sub

    <Extension()> Public Sub SendToClipboard(ByVal WebWin As WebBrowser)
        SupExtWebBrowser.SendToClipboard(WebWin)
    End Sub

    ''' <summary>
    ''' SelOnly defaults to False, so a bare call sends the whole grid; the browser overloads offer
    ''' no such choice.
    ''' </summary>
    <Extension()> Public Sub SendToExcel(ByVal DatGrd As DataGridView, Optional ByVal SelOnly As Boolean = False)
        GenDataGrid.SendToExcel(DatGrd, SelOnly)
    End Sub

    <Extension()> Public Sub SendToExcel(ByVal WebWin As WebBrowser)
        SupExtWebBrowser.SendToExcel(WebWin)
    End Sub

    <Extension()> Public Sub SendToWord(ByVal DatGrd As DataGridView, Optional ByVal SelOnly As Boolean = False)
        GenDataGrid.SendToWord(DatGrd, SelOnly)
    End Sub

    <Extension()> Public Sub SendToWord(ByVal WebWin As WebBrowser)
        SupExtWebBrowser.SendToWord(WebWin)
    End Sub

    <Extension()> Public Sub SaveAsFile(ByVal WebWin As WebBrowser, ByVal FilNam As String)
        SupExtWebBrowser.SaveAsFile(WebWin, FilNam)
    End Sub

    <Extension()> Public Sub SendToMtext(ByVal WebWin As WebBrowser)
        SupExtWebBrowser.SendToMtext(WebWin)
    End Sub

    ''' <summary>
    ''' The parameters pass through in the same order. Since this is not an extension, the browser
    ''' is given as the first argument.
    ''' </summary>
    Public Sub ReportGenerate(ByVal WebWin As WebBrowser, ByVal RepTit As String, ByVal RepHdr As IDictionary(Of String, String),
                              ByVal RepTbl As DataTable, ByVal RepFtr As IDictionary(Of String, String))
        SupExtWebBrowser.ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
    End Sub

    ''' <summary>
    ''' The browser argument of the settings getters and setters is handed on, but SupExtWebBrowser
    ''' reads and writes one registry section for all of them, so every report browser shares the
    ''' same settings.
    ''' </summary>
    Public Function ReportBorder(ByVal WebWin As WebBrowser) As Boolean
        Return SupExtWebBrowser.ReportBorder(WebWin)
    End Function

    Public Function ReportCommas(ByVal WebWin As WebBrowser) As Boolean
        Return SupExtWebBrowser.ReportCommas(WebWin)
    End Function

    Public Function ReportDecimals(ByVal WebWin As WebBrowser) As Integer
        Return SupExtWebBrowser.ReportDecimals(WebWin)
    End Function

    Public Function ReportFont(ByVal WebWin As WebBrowser) As String
        Return SupExtWebBrowser.ReportFont(WebWin)
    End Function

    Public Function ReportPadding(ByVal WebWin As WebBrowser) As Integer
        Return SupExtWebBrowser.ReportPadding(WebWin)
    End Function

    Public Function ReportSize(ByVal WebWin As WebBrowser) As Integer
        Return SupExtWebBrowser.ReportSize(WebWin)
    End Function

    Public Sub SetReportBorder(ByVal WebWin As WebBrowser, ByVal NewVal As Boolean)
        SupExtWebBrowser.SetReportBorder(WebWin, NewVal)
    End Sub

    Public Sub SetReportCommas(ByVal WebWin As WebBrowser, ByVal NewVal As Boolean)
        SupExtWebBrowser.SetReportCommas(WebWin, NewVal)
    End Sub

    Public Sub SetReportDecimals(ByVal WebWin As WebBrowser, ByVal NewVal As Integer)
        SupExtWebBrowser.SetReportDecimals(WebWin, NewVal)
    End Sub

    Public Sub SetReportFont(ByVal WebWin As WebBrowser, ByVal NewVal As String)
        SupExtWebBrowser.SetReportFont(WebWin, NewVal)
    End Sub

    Public Sub SetReportPadding(ByVal WebWin As WebBrowser, ByVal NewVal As Integer)
        SupExtWebBrowser.SetReportPadding(WebWin, NewVal)
    End Sub

    ''' <summary>
    ''' SupExtWebBrowser clamps the size to 1 through 7 before storing it, so 9 is stored as 7 and 0
    ''' as 1.
    ''' </summary>
    Public Sub SetReportSize(ByVal WebWin As WebBrowser, ByVal NewVal As Integer)
        SupExtWebBrowser.SetReportSize(WebWin, NewVal)
    End Sub

#End Region

#Region "Further forms called unqualified"

    ''' <summary>How Centroid places its point (as SupExtPoint3d.CentroidMethod).</summary>
    Public Enum CentroidMethod
        ''' <summary>
        ''' The members take their values from SupExtPoint3d.CentroidMethod, so the two enums cannot
        ''' drift apart in number.
        ''' </summary>
        Standard = SupExtPoint3d.CentroidMethod.Standard
        AlwaysInside = SupExtPoint3d.CentroidMethod.AlwaysInside
    End Enum

    ''' <summary>
    ''' The CInt round trip maps this module's enum onto the class's enum by number. It is sound
    ''' only because the values above are copied from the class enum.
    ''' </summary>
    <Extension()> Public Function Centroid(ByVal PntLst As IList(Of Point3d), ByVal UseMet As CentroidMethod) As Point3d
        Return SupExtPoint3d.Centroid(PntLst, CType(CInt(UseMet), SupExtPoint3d.CentroidMethod))
    End Function

    ''' <summary>Orders points by X, then Y.</summary>
    Public Function Point3dByXY(ByVal PntOne As Point3d, ByVal PntTwo As Point3d) As Integer
        ' Returns a negative, zero or positive number in the manner of Comparison(Of Point3d), so
        ' it can be handed to List.Sort.
        Return SupExtPoint3d.Point3dByXY(PntOne, PntTwo)
    End Function

    ''' <summary>Orders points by Y, then X (Z ignored).</summary>
    Public Function Point3dByYX(ByVal PntOne As Point3d, ByVal PntTwo As Point3d) As Integer
        ' Example: (5,1) sorts before (2,3) because 1 < 3. For (2,3) and (1,3) the Y values tie,
        ' so X decides and (1,3) comes first. Z is never read, so points that differ only in Z
        ' compare equal.
        Dim CmpVal As Integer = PntOne.Y.CompareTo(PntTwo.Y)
        If CmpVal <> 0 Then Return CmpVal
        Return PntOne.X.CompareTo(PntTwo.X)
    End Function

    ''' <summary>The points turned about the base point by the angle (degrees, counterclockwise), in plan.</summary>
    Public Function Rotated(ByVal PntLst As IEnumerable(Of Point3d), ByVal BasPnt As Point3d, ByVal RotDeg As Double) As List(Of Point3d)
        ' Degrees become radians, and the turn is about the Z axis through BasPnt, so X and Y
        ' change while Z stays. Example: 90 degrees about the origin takes (1,0,5) to (0,1,5), up
        ' to rounding.
        Dim RotMtx As Matrix3d = Matrix3d.Rotation(RotDeg * Math.PI / 180, Vector3d.ZAxis, BasPnt)
        ' A new list is returned, and the input points are left as they were.
        Return PntLst.Select(Function(P) P.TransformBy(RotMtx)).ToList
    End Function

    ''' <summary>Gives the point the elevation of the line BegPnt-EndPnt where it lies along it (by plan distance).</summary>
    <Extension()> Public Sub SetElevOnGrade(ByRef UsePnt As Point3d, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d)
        ' PntElevOnLine gets the line's two ends and the point itself. Its result is written back
        ' through the ByRef receiver, so the caller's point takes on the new Z.
        SupExtPoint3d.SetElevAbsolute(UsePnt, SupExtPoint3d.PntElevOnLine(BegPnt, EndPnt, UsePnt))
    End Sub

    ''' <summary>
    ''' Removes vertices of the run that add little: a vertex goes when its turn is under DefAng
    ''' degrees or it lies within MinDis of the last kept vertex, as long as the kept vertices stay
    ''' no more than MaxDis apart. The first and last vertices stay.
    ''' </summary>
    Public Sub Weed(ByVal PntLst As List(Of Point3d), ByVal DefAng As Double, ByVal MinDis As Double, ByVal MaxDis As Double)
        ' With fewer than three points there is no inner vertex to weigh, so the list is left as
        ' it is.
        If PntLst.Count < 3 Then Exit Sub
        Dim KepLst As New List(Of Point3d) From {PntLst(0)}
        For PntIdx As Integer = 1 To PntLst.Count - 2
            ' LasPnt is the last kept vertex, not the previous input vertex, so after a drop the
            ' turn and the distances are measured from further back along the run.
            Dim LasPnt As Point3d = KepLst(KepLst.Count - 1), CurPnt As Point3d = PntLst(PntIdx), NxtPnt As Point3d = PntLst(PntIdx + 1)
            ' Taking the absolute value before Mod keeps the result within 0 to 360, and the next
            ' line folds it into 0 to 180. Example: azimuths of 350 and 10 give |10 - 350| = 340,
            ' which folds to 20, the real turn.
            Dim TrnAng As Double = Math.Abs(SupExtMath.Azimuth(CurPnt, NxtPnt) - SupExtMath.Azimuth(LasPnt, CurPnt)) Mod 360
            If TrnAng > 180 Then TrnAng = 360 - TrnAng
            ' A vertex is a candidate for dropping when it turns less than DefAng or sits closer
            ' than MinDis to the last kept vertex.
            Dim CanDrp As Boolean = TrnAng < DefAng OrElse SupExtMath.Distance(LasPnt, CurPnt, False) < MinDis
            ' A candidate is dropped only while the next input point stays within MaxDis of the
            ' last kept vertex. Otherwise the gap would grow too long, so the vertex is kept.
            ' Example with DefAng 5 and MaxDis 50: a vertex turning 2 degrees is dropped when that
            ' span is 40, but kept when it is 60.
            If CanDrp AndAlso SupExtMath.Distance(LasPnt, NxtPnt, False) <= MaxDis Then Continue For
            KepLst.Add(CurPnt)
        Next
        ' The last point is added after the loop, so it stays however sharply the run turns there.
        KepLst.Add(PntLst(PntLst.Count - 1))
        ' The list is rewritten in place, so every holder of the same list sees only the weeded
        ' points.
        PntLst.Clear()
        PntLst.AddRange(KepLst)
    End Sub

    ''' <summary>True for a figure of more than two vertices (a polyline of any kind).</summary>
    Public Function MultiPoint(ByVal EntObj As Entity) As Boolean
        ' Only lightweight, 2D and 3D polylines qualify. Lines, arcs, splines and every other
        ' entity return False at once.
        If Not (TypeOf EntObj Is Polyline OrElse TypeOf EntObj Is Polyline2d OrElse TypeOf EntObj Is Polyline3d) Then Return False
        ' A polyline with just two vertices still returns False.
        Return SupExtCurve.Points(CType(EntObj, Curve)).Count > 2
    End Function

    ''' <summary>The polyline's vertices with each arc replaced by chords (of a tenth of its length at most).</summary>
    Public Function DeCurved(ByVal PlnObj As Polyline) As List(Of Point3d)
        Dim RetLst As New List(Of Point3d)
        ' A closed polyline has one segment per vertex, the last running back to vertex 0; an open
        ' one has one segment fewer.
        Dim SegCnt As Integer = IIf(PlnObj.Closed, PlnObj.NumberOfVertices, PlnObj.NumberOfVertices - 1)
        For SegIdx As Integer = 0 To SegCnt - 1
            ' Each segment adds its start vertex first, so the points stay in order along the
            ' polyline.
            RetLst.Add(PlnObj.GetPoint3dAt(SegIdx))
            If PlnObj.GetBulgeAt(SegIdx) <> 0 Then
                ' The distances at parameters SegIdx and SegIdx + 1 are the segment's start and
                ' end along the polyline. The nine points at tenths between them split the arc
                ' into ten chords. Example: an arc from distance 20 to 30 adds points at 21, 22,
                ' and so on up to 29.
                Dim BegDst As Double = PlnObj.GetDistanceAtParameter(SegIdx), EndDst As Double = PlnObj.GetDistanceAtParameter(SegIdx + 1)
                For ChdIdx As Integer = 1 To 9
                    RetLst.Add(PlnObj.GetPointAtDist(BegDst + (EndDst - BegDst) * ChdIdx / 10))
                Next
            End If
        Next
        ' The closing point is vertex 0 again for a closed polyline, so its first and last points
        ' are equal. For an open polyline it is the last vertex.
        RetLst.Add(IIf(PlnObj.Closed, PlnObj.GetPoint3dAt(0), PlnObj.GetPoint3dAt(PlnObj.NumberOfVertices - 1)))
        Return RetLst
    End Function

    ''' <summary>The points at the distances along the curve (distances past its end are left out).</summary>
    Public Function PointsAtDist(ByVal CrvObj As Curve, ByVal DstLst As IEnumerable(Of Double)) As List(Of Point3d)
        Dim CrvLen As Double = SupExtCurve.Length3D(CrvObj)
        ' The small allowance lets a distance that overshoots the length only by rounding still
        ' give the end point, and Math.Min pulls it back onto the curve. Example: length 100 and
        ' distances -1, 50, 100.0000000005 and 101 give points at 50 and 100 only. The input's
        ' order and repeats are kept.
        Return DstLst.Where(Function(D) D >= 0 AndAlso D <= CrvLen + 0.000000001).Select(Function(D) CrvObj.GetPointAtDist(Math.Min(D, CrvLen))).ToList
    End Function

    ''' <summary>
    ''' The distances along the curve where its arcs begin ("BC") and end ("EC"), in order along
    ''' the curve; a lone arc gives its two ends.
    ''' </summary>
    Public Function CurveInfo(ByVal CrvObj As Curve) As List(Of KeyValuePair(Of Double, String))
        Dim RetLst As New List(Of KeyValuePair(Of Double, String))
        ' An arc counts as a single curve running from distance 0 to its full length.
        If TypeOf CrvObj Is Arc Then
            RetLst.Add(New KeyValuePair(Of Double, String)(0, "BC"))
            RetLst.Add(New KeyValuePair(Of Double, String)(SupExtCurve.Length3D(CrvObj), "EC"))
        ElseIf TypeOf CrvObj Is Polyline Then
            Dim PlnObj As Polyline = CType(CrvObj, Polyline)
            ' The segment count follows the same rule as in DeCurved, so a closed polyline's last
            ' segment is included.
            Dim SegCnt As Integer = IIf(PlnObj.Closed, PlnObj.NumberOfVertices, PlnObj.NumberOfVertices - 1)
            For SegIdx As Integer = 0 To SegCnt - 1
                ' Straight segments (bulge 0) give no entry.
                If PlnObj.GetBulgeAt(SegIdx) = 0 Then Continue For
                ' Two arcs that meet give an EC and a BC at the same distance, and the two are not
                ' merged. Any curve other than an arc or a lightweight polyline returns an empty
                ' list.
                RetLst.Add(New KeyValuePair(Of Double, String)(PlnObj.GetDistanceAtParameter(SegIdx), "BC"))
                RetLst.Add(New KeyValuePair(Of Double, String)(PlnObj.GetDistanceAtParameter(SegIdx + 1), "EC"))
            Next
        End If
        Return RetLst
    End Function

    ''' <summary>
    ''' StaDst and OfsDst are ByRef results, and the Boolean is handed back unchanged.
    ''' </summary>
    Public Function PointDistOffset(ByVal CrvObj As Curve, ByVal ChkPnt As Point3d, ByRef StaDst As Double, ByRef OfsDst As Double) As Boolean
        Return SupExtCurve.PointDistOffset(CrvObj, ChkPnt, StaDst, OfsDst)
    End Function

    ''' <summary>The entity's colour index as shown: its layer's for ByLayer.</summary>
    Public Function ColorShown(ByVal EntObj As Entity) As Long
        ' Index 256 means ByLayer. Any other index, including 0 for ByBlock, is returned as the
        ' entity's own.
        If EntObj.ColorIndex <> 256 Then Return EntObj.ColorIndex
        ' ObjectId.GetObject opens through the database's top transaction, so a transaction has to
        ' be running whenever ByLayer is met.
        Return CType(EntObj.LayerId.GetObject(OpenMode.ForRead), LayerTableRecord).Color.ColorIndex
    End Function

    ''' <summary>The entity's linetype as shown: its layer's for ByLayer.</summary>
    Public Function LtypeShown(ByVal EntObj As Entity) As String
        ' "ByLayer" is matched without regard to case. "ByBlock" and named linetypes come back as
        ' stored.
        If Not EntObj.Linetype.Equals("ByLayer", StringComparison.OrdinalIgnoreCase) Then Return EntObj.Linetype
        Dim LayRec As LayerTableRecord = CType(EntObj.LayerId.GetObject(OpenMode.ForRead), LayerTableRecord)
        ' Two lookups are made, first the layer record and then its linetype record, whose name is
        ' returned. Both need a running transaction, as in ColorShown.
        Return CType(LayRec.LinetypeObjectId.GetObject(OpenMode.ForRead), LinetypeTableRecord).Name
    End Function

    ''' <summary>Makes the mtext show a field of the code, evaluated now.</summary>
    Public Sub SetTextAsField(ByVal MtxObj As MText, ByVal FldCod As String)
        ' Evaluating before SetField gives the mtext a current value at once.
        Dim NewFld As New Field(FldCod, True)
        NewFld.Evaluate()
        MtxObj.SetField(NewFld)
        ' The field joins the database only through the top transaction of the mtext's own
        ' database. The mtext must therefore already be in a database, and a transaction must be
        ' running; a new mtext not yet added has no database.
        MtxObj.Database.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(NewFld, True)
    End Sub

    Public Function GroupAddAnon(ByVal GrpDsc As String) As Group
        Return SupExtGroup.GroupAddAnon(GrpDsc)
    End Function

    Public Function HandleEquals(ByVal TypVal As TypedValue, ByVal ChkHnd As Object) As Boolean
        Return SupExtResultBuffer.HandleEquals(TypVal, ChkHnd)
    End Function

#End Region

#Region "Validity, sizes and offsets"

    ''' <summary>True when the string holds something other than blanks (as GenStrings.IsValid).</summary>
    <Extension()> Public Function IsValid(ByVal ChkStr As String) As Boolean
        ' The string form is an extension and the Object form below is not, so s.IsValid() always
        ' reaches this form.
        Return GenStrings.IsValid(ChkStr)
    End Function

    ''' <summary>True when the value's text holds something other than blanks (as GenStrings.IsValid).</summary>
    Public Function IsValid(ByVal ChkVal As Object) As Boolean
        ' Called as IsValid(value) for any value, such as a grid cell's contents.
        Return GenStrings.IsValid(ChkVal)
    End Function

    <Extension()> Public Function IsValid(ByVal ChkPnt As Point3d) As Boolean
        Return SupExtPoint3d.IsValid(ChkPnt)
    End Function

    <Extension()> Public Function IsValid(ByVal ChkPnt As Point2d) As Boolean
        Return SupExtPoint2d.IsValid(ChkPnt)
    End Function

    <Extension()> Public Function IsValid(ByVal ChkExt As Extents3d) As Boolean
        Return SupExtExtents3d.IsValid(ChkExt)
    End Function

    <Extension()> Public Function Width(ByVal UseExt As Extents3d) As Double
        Return SupExtExtents3d.Width(UseExt)
    End Function

    <Extension()> Public Function Height(ByVal UseExt As Extents3d) As Double
        Return SupExtExtents3d.Height(UseExt)
    End Function

    <Extension()> Public Function Width(ByVal UseExt As Extents2d) As Double
        ' Example: a minimum of (2,3) and a maximum of (10,7) give a width of 8 and a height of 4.
        Return UseExt.MaxPoint.X - UseExt.MinPoint.X
    End Function

    <Extension()> Public Function Height(ByVal UseExt As Extents2d) As Double
        Return UseExt.MaxPoint.Y - UseExt.MinPoint.Y
    End Function

    <Extension()> Public Function Center(ByVal UseExt As Extents3d) As Point3d
        Return SupExtExtents3d.Center(UseExt)
    End Function

    ''' <summary>Sets the box's lowest X.</summary>
    <Extension()> Public Sub SetMinX(ByRef UseExt As Extents3d, ByVal NewVal As Double)
        ' A new box is built that keeps the other five coordinates, and ByRef hands it back to the
        ' caller's variable.
        UseExt = New Extents3d(New Point3d(NewVal, UseExt.MinPoint.Y, UseExt.MinPoint.Z), UseExt.MaxPoint)
    End Sub

    ''' <summary>Sets the box's lowest Y.</summary>
    <Extension()> Public Sub SetMinY(ByRef UseExt As Extents3d, ByVal NewVal As Double)
        UseExt = New Extents3d(New Point3d(UseExt.MinPoint.X, NewVal, UseExt.MinPoint.Z), UseExt.MaxPoint)
    End Sub

    ''' <summary>Sets the box's highest X.</summary>
    <Extension()> Public Sub SetMaxX(ByRef UseExt As Extents3d, ByVal NewVal As Double)
        UseExt = New Extents3d(UseExt.MinPoint, New Point3d(NewVal, UseExt.MaxPoint.Y, UseExt.MaxPoint.Z))
    End Sub

    ''' <summary>Sets the box's highest Y.</summary>
    <Extension()> Public Sub SetMaxY(ByRef UseExt As Extents3d, ByVal NewVal As Double)
        UseExt = New Extents3d(UseExt.MinPoint, New Point3d(UseExt.MaxPoint.X, NewVal, UseExt.MaxPoint.Z))
    End Sub

    <Extension()> Public Function North(ByVal UsePnt As Point3d, ByVal DstVal As Double) As Point3d
        Return SupExtPoint3d.North(UsePnt, DstVal)
    End Function

    <Extension()> Public Function East(ByVal UsePnt As Point3d, ByVal DstVal As Double) As Point3d
        Return SupExtPoint3d.East(UsePnt, DstVal)
    End Function

    ''' <summary>
    ''' This is not LINQ's ToList: the receiver is a single ObjectId, so the call resolves here by
    ''' its type.
    ''' </summary>
    <Extension()> Public Function ToList(ByVal UseOid As ObjectId) As List(Of ObjectId)
        Return SupExtObjectId.ToList(UseOid)
    End Function

#End Region

End Module
