' Manages named grid and TIN surfaces stored in the drawing as entries of a "MapWorks"
' sub-dictionary under the named objects dictionary, with keys shaped like "GRD[name]" or
' "TIN[name]". Most routines find the surface by walking that dictionary and reading the name
' between the brackets. Import, attach, export, rename and remove routines change those entries,
' while GetNameDict lists them and renames duplicate names. A module-level cache (CurNam, CurTin,
' CurGrd) holds one loaded surface for repeated elevation, intersection and contour queries; the
' TIN is always checked before the grid. Objects are read through ObjectId.GetObject, which uses
' the database's top transaction, so callers must have one open.
Imports DotNetSupp
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenSystem
Imports DotNetSupp.GenIo
Imports DotNetSupp.GenDateTime
Imports SupExtGui.GuiSupport
Imports SupExtGui.GuiStrings
Imports SupExtApp.AppSupport
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Collections.Generic

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors

Public Module Surfaces

    ''' <summary>
    ''' Result record filled by EditorSelect; a default instance, with ValRes False, means nothing
    ''' was picked. ExtBox is not set by EditorSelect.
    ''' </summary>
    Structure SurfaceInfo
        Dim SurNam As String
        Dim SurDes As String
        Dim ExtBox As Autodesk.AutoCAD.DatabaseServices.Extents3d
        Dim KeyNam As String
        Dim SurTyp As String
        Dim StoTyp As String
        Dim ObjOid As ObjectId
        Dim ValRes As Boolean
    End Structure

    ''' <summary>
    ''' Name of the surface held in the cache below; an empty string means nothing is cached.
    ''' Loaders compare a requested name with it to skip reloading.
    ''' </summary>
    Dim CurNam As String = ""
    ''' <summary>
    ''' Cached TIN. A grid load replaces it with an empty TinSurface, so that the IsValid checks,
    ''' which test the TIN first, fall through to the grid.
    ''' </summary>
    Dim CurTin As New TinSurface
    Dim CurGrd As New GridSurface

    ''' <summary>
    ''' Loads SurNam into the cache whenever it is a known surface, even when it is already current,
    ''' and returns True if either cached surface is valid afterwards. If SurNam is unknown, the
    ''' earlier cache is kept, and the result reflects that surface.
    ''' </summary>
    Public Function Activate(ByVal SurNam As String) As Boolean
        Activate = False

        Dim SurLst As Dictionary(Of String, String) = GetNameDict()
        If SurLst.ContainsKey(SurNam) Then
            Dim KeyNam As String = KeyName(SurNam)
            ' The type comes from GetNameDict ("GRID" or "TIN"), while the load uses the full
            ' stored key from KeyName, for example "TIN[ROAD]" for the name ROAD.
            If SurLst.Item(SurNam) = "GRID" Then
                CurTin = New TinSurface
                CurGrd.LoadGrid(KeyNam)
            ElseIf SurLst.Item(SurNam) = "TIN" Then
                CurTin.LoadTin(KeyNam, False)
            End If
            CurNam = SurNam
        End If
        ' TIN first: after a TIN load the old grid object is left in place, so checking the TIN
        ' first makes the newly loaded TIN win.
        If CurTin.IsValid Then
            Activate = True
        ElseIf CurGrd.IsValid Then
            Activate = True
        End If

    End Function

    ''' <summary>
    ''' Registers a link to an external surface file under its file name without extension, for
    ''' example C:\data\Site.xyz gives Site. Returns False if that name already exists
    ''' (case-insensitive, through GetNameDict) or if the extension matches neither the grid nor the
    ''' TIN filters.
    ''' </summary>
    Public Function Attach(ByVal FilNam As String) As Boolean
        Attach = False

        Dim SurNam As String = Path.GetFileNameWithoutExtension(FilNam)
        Dim SurLst As Dictionary(Of String, String) = GetNameDict()

        If Not SurLst.ContainsKey(SurNam) Then
            Dim ChkIn As String = Path.GetExtension(FilNam).ToUpper
            Dim GrdFmt As String = ExtString(GridSupport.GrdImportFilters).ToUpper
            Dim TinFmt As String = ExtString(TinSupport.TinImportFilters).ToUpper

            ' SaveLink is given the file path rather than a surface name; the temporary object is
            ' dropped straight after.
            If FileType(FilNam) = "GRID" Then
                Dim Grd As New GridSurface
                Grd.SaveLink(FilNam)
                Grd = Nothing
                Attach = True
            ElseIf FileType(FilNam) = "TIN" Then
                Dim Tin As New TinSurface
                Tin.SaveLink(FilNam)
                Tin = Nothing
                Attach = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Fixed default breakline settings returned as a fresh dictionary on each call, so a caller
    ''' may change its copy freely.
    ''' </summary>
    Public Function BreaklineParms() As Dictionary(Of String, Double)
        Dim ParLst As New Dictionary(Of String, Double)
        ParLst.Add("MaxDis", 100.0#)
        ParLst.Add("MidOrd", 1.0#)
        ParLst.Add("WedAng", 4.0#)
        ParLst.Add("WedDis", 15.0#)
        BreaklineParms = ParLst
    End Function

    ''' <summary>
    ''' Returns the contour polylines at one elevation, wrapped in a one-element interval list. It
    ''' reads the cached CurGrd or CurTin and does not load SurNam itself, so a loader such as
    ''' Activate must have made SurNam current first.
    ''' </summary>
    Public Function Contours(ByVal SurNam As String, ByVal ConElv As Double) As List(Of List(Of Point3d))

        Contours = New List(Of List(Of Point3d))
        If IsValid(SurNam) Then
            Dim SurLst As Dictionary(Of String, String) = GetNameDict()
            Dim IntVal As List(Of Double) = New List(Of Double)({ConElv})

            If SurLst.Item(SurNam) = "GRID" Then
                Contours = CurGrd.Contours(IntVal, Nothing)
            ElseIf SurLst.Item(SurNam) = "TIN" Then
                ' The progress display is switched off for this single-level request and switched
                ' back on afterwards; an exception in Contours would skip the reset.
                CurTin.ShowProgress = False
                Contours = CurTin.Contours(IntVal, Nothing)
                CurTin.ShowProgress = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Clears the cache, so the next loader call reloads from the drawing no matter which name it
    ''' is given.
    ''' </summary>
    Public Sub Deactivate()

        CurTin = New TinSurface
        CurGrd = New GridSurface
        CurNam = ""

    End Sub

    ''' <summary>
    ''' Lists every bracketed key in the MapWorks dictionary, without filtering by type prefix, and
    ''' lets the user choose one. The key and ObjectId of the choice are returned in a SurfaceInfo.
    ''' </summary>
    Public Function EditorSelect() As SurfaceInfo

        EditorSelect = Nothing

        Dim SurLst As New Dictionary(Of String, String)
        Dim OidLst As New Dictionary(Of String, ObjectId)

        Dim DicOid As ObjectId = ActDbs.NamedObjectsDictionaryId
        Dim DicObj As DBDictionary = DicOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

        If DicObj.Contains("MapWorks") Then             ' Is there a [MapWorks] sub-Dictionary?
            Dim MapOid As ObjectId = DicObj.GetAt("MapWorks")
            Dim MapObj As DBDictionary = MapOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            For Each DicEnt As DictionaryEntry In MapObj
                Dim EntKey As String = DicEnt.Key.ToString
                If EntKey.Contains("[") AndAlso EntKey.Contains("]") Then ' Is it a valid key name ?
                    Dim SurNam As String = Extract(EntKey, "[", "]")
                    SurLst.Add(SurNam, DicEnt.Key)
                    OidLst.Add(SurNam, DicEnt.Value)
                End If
            Next
        End If

        Dim SurSel As String = ""
        ' With exactly one surface, it is chosen without a prompt; otherwise the selection dialog
        ' is shown, and an empty list still goes to the dialog.
        If SurLst.Count = 1 Then
            SurSel = KeyList(SurLst).Item(0)
        Else
            SurSel = AppSupport.SelectItem("Select Surface", SurLst, False)
        End If

        If IsValid(SurSel) Then
            EditorSelect.SurNam = SurSel
            EditorSelect.SurDes = ""
            EditorSelect.KeyNam = SurLst.Item(SurSel)
            ' SurTyp is the first three characters of the stored key, for example "GRD" from
            ' "GRD[SITE]".
            EditorSelect.SurTyp = EditorSelect.KeyNam.Substring(0, 3)
            ' StoTyp is whatever the last three characters of the stored key are.
            EditorSelect.StoTyp = EditorSelect.KeyNam.Substring(EditorSelect.KeyNam.Length - 3, 3)
            EditorSelect.ObjOid = OidLst.Item(SurSel)
            EditorSelect.ValRes = True
        End If

    End Function

    ''' <summary>
    ''' Returns the elevation of the cached surface at ChkPnt, loading SurNam first if it is not the
    ''' current name. When no cached surface is valid, -32767.0 is returned unchanged.
    ''' </summary>
    Public Function ElevAtPoint(ByVal ChkPnt As Point3d, ByVal SurNam As String) As Double

        ElevAtPoint = -32767.0#

        ' The name comparison is case-sensitive, so "road" after "ROAD" reloads the same surface,
        ' although the lookup in GetNameDict ignores case.
        If SurNam.Equals(CurNam) = False Then
            Dim SurLst As Dictionary(Of String, String) = GetNameDict()
            If SurLst.ContainsKey(SurNam) Then
                Dim KeyNam As String = KeyName(SurNam)
                If SurLst.Item(SurNam) = "GRID" Then
                    CurTin = New TinSurface
                    CurGrd.LoadGrid(KeyNam)
                ElseIf SurLst.Item(SurNam) = "TIN" Then
                    CurTin.LoadTin(KeyNam, False)
                End If
                CurNam = SurNam
            End If
        End If

        ' The TIN takes precedence, as in Activate; the grid is used only when the cached TIN is
        ' not valid.
        If CurTin.IsValid Then
            ElevAtPoint = CurTin.ElevationAt(ChkPnt)
        ElseIf CurGrd.IsValid Then
            ElevAtPoint = CurGrd.ElevationAt(ChkPnt)
        End If

    End Function

    ''' <summary>
    ''' Sets the Z of each point in PntLst from the named surface, loading it into the cache if
    ''' needed. With the default empty name nothing is done.
    ''' </summary>
    Public Sub ElevatePoints(ByRef PntLst As List(Of Point3d), Optional ByVal SurNam As String = "")

        If IsValid(SurNam) Then
            Dim SurLst As Dictionary(Of String, String) = GetNameDict()
            If SurNam.Equals(CurNam) = False Then
                If SurLst.ContainsKey(SurNam) Then
                    Dim KeyNam As String = KeyName(SurNam)
                    If SurLst.Item(SurNam) = "GRID" Then
                        CurTin = New TinSurface
                        CurGrd.LoadGrid(KeyNam)
                    ElseIf SurLst.Item(SurNam) = "TIN" Then
                        CurTin.LoadTin(KeyNam, False)
                    End If
                    CurNam = SurNam
                End If
            End If

            Dim NewElv As Double = 0.0#
            ' Grid points are sampled one at a time, while a TIN hands the whole point list to
            ' TriangleList.ElevatePoints along with its basic triangles.
            If SurLst.Item(SurNam) = "GRID" Then
                For PntCnt As Integer = 0 To PntLst.Count - 1
                    NewElv = CurGrd.ElevationAt(PntLst.Item(PntCnt))
                    SetElevAbsolute(PntLst.Item(PntCnt), NewElv)
                Next PntCnt
            ElseIf SurLst.Item(SurNam) = "TIN" Then
                ' GetTrianglesBasic is called once per call, so the triangles are not rebuilt for
                ' each point.
                Dim TriLst As List(Of Triangle) = CurTin.GetTrianglesBasic
                TriangleList.ElevatePoints(TriLst, PntLst, True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads a fresh surface object from the drawing for the export instead of the cache, so the
    ''' cached surface and CurNam are left untouched.
    ''' </summary>
    Public Function Export(ByVal SurNam As String, ByVal FilNam As String, ByVal OutOpt As Integer) As Boolean
        Export = False

        Dim SurLst As Dictionary(Of String, String) = GetNameDict()
        If SurLst.ContainsKey(SurNam) Then
            Dim KeyNam As String = Surfaces.KeyName(SurNam)
            ' The output format is chosen by the target file's extension; a file of the other
            ' surface type writes nothing and returns False.
            If FileType(FilNam) = "GRID" AndAlso SurLst.Item(SurNam) = "GRID" Then
                ' OutOpt is passed unchanged to SaveFile; this routine does not interpret it.
                Dim Grd As New GridSurface
                Grd.LoadGrid(KeyNam)
                Grd.SaveFile(FilNam, OutOpt)
                Grd = Nothing
                Export = True
            ElseIf FileType(FilNam) = "TIN" AndAlso SurLst.Item(SurNam) = "TIN" Then
                Dim Tin As New TinSurface
                Tin.LoadTin(KeyNam, False)
                Tin.SaveFile(FilNam, OutOpt)
                Tin = Nothing
                Export = True
            End If
        End If

    End Function

    Public Function Extents(ByVal SurNam As String) As Autodesk.AutoCAD.DatabaseServices.Extents3d
        Extents = Nothing

    End Function

    ''' <summary>
    ''' Classifies a path by its extension: "GRID" if the upper-cased extension occurs in the grid
    ''' import filter string, else "TIN" if it occurs in the TIN one, else an empty string.
    ''' </summary>
    Public Function FileType(ByVal FilNam As String) As String
        FileType = ""

        Dim ChkIn As String = Path.GetExtension(FilNam).ToUpper
        Dim GrdFmt As String = ExtString(GridSupport.GrdImportFilters).ToUpper
        Dim TinFmt As String = ExtString(TinSupport.TinImportFilters).ToUpper
        ' Grid is tested first, so an extension listed in both filter sets counts as a grid. The
        ' test is a substring match on the joined filter text.
        If GrdFmt.Contains(ChkIn) = True Then Return "GRID"
        If TinFmt.Contains(ChkIn) = True Then Return "TIN"

    End Function

    ''' <summary>
    ''' Finds the dictionary entry whose bracketed name equals SurNam exactly (case-sensitive,
    ''' unlike KeyName) and returns its ObjectId, or ObjectId.Null.
    ''' </summary>
    Public Function GetObjectId(ByVal SurNam As String) As Autodesk.AutoCAD.DatabaseServices.ObjectId

        GetObjectId = ObjectId.Null

        Dim DicOid As ObjectId = SupExtDatabase.ActDbs.NamedObjectsDictionaryId
        Dim DicObj As DBDictionary = DicOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
        If DicObj.Contains("MapWorks") Then             ' Is there a [MapWorks] sub-Dictionary?
            Dim MapOid As ObjectId = DicObj.GetAt("MapWorks")
            Dim MapObj As DBDictionary = MapOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            For Each DicEnt As DictionaryEntry In MapObj
                Dim EntKey As String = DicEnt.Key.ToString
                If EntKey.Contains("[") AndAlso EntKey.Contains("]") Then ' Is it a valid key name ?
                    Dim FilNam As String = Extract(EntKey, "[", "]")
                    If FilNam.Equals(SurNam) = True Then
                        Return DicEnt.Value
                    End If
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' Builds the name-to-type map used by most routines and renames duplicate names in the drawing
    ''' while doing it. The map contains only keys that start with "GRD[" or "TIN[", with the value
    ''' "GRID" or "TIN".
    ''' </summary>
    Public Function GetNameDict() As Dictionary(Of String, String)
        ' The sorted map treats names differing only in case as the same, so "Road" after "ROAD"
        ' counts as a duplicate and gets renamed.
        Dim SurLst As New SortedDictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Dim ChgFlg As Boolean = False
        Dim DicOid As ObjectId = SupExtDatabase.ActDbs.NamedObjectsDictionaryId
        Dim DicObj As DBDictionary = DicOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
        ' Without a MapWorks dictionary the result is empty and nothing is written.
        If DicObj.Contains("MapWorks") = True Then
            Dim MapOid As ObjectId = DicObj.GetAt("MapWorks")
            ' Opened for write because a duplicate name may be renamed once the entries are
            ' listed.
            Dim MapObj As DBDictionary = MapOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            Dim RenLst As New Dictionary(Of String, String)
            ' Renames are collected in RenLst during the loop and applied afterwards, because
            ' renaming entries of the DBDictionary while enumerating it would change the
            ' collection being iterated.
            For Each DicEnt As DictionaryEntry In MapObj
                Dim EntKey As String = DicEnt.Key.ToString
                If EntKey.Contains("[") AndAlso EntKey.Contains("]") Then
                    Dim SurNam As String = Extract(EntKey, "[", "]")
                    ' The first entry with a given name keeps it, and each later entry with the
                    ' same name gets its own new key.
                    If SurLst.ContainsKey(SurNam) Then          ' Is there a duplicate name ?
                        Dim NewNam As String = DateTimeKey(Nothing)   ' Then Get new Unique key
                        ' A duplicate gets its new name from a key such as DateTimeKey, put
                        ' between the brackets only; the stored key is renamed after the loop, and
                        ' SurNam uses the new name for the rest of this pass.
                        EntKey = EntKey.Replace("[" & SurNam & "]", "[" & NewNam & "]")
                        RenLst.Add(DicEnt.Key.ToString, EntKey)
                        SurNam = NewNam
                        ChgFlg = True
                    End If

                    ' Keys with brackets but neither prefix are still checked for duplicates, yet
                    ' they are left out of the result.
                    If EntKey.StartsWith("GRD[") Then           ' If type "GRD[]"
                        SurLst.Add(SurNam, "GRID")
                    ElseIf EntKey.StartsWith("TIN[") Then      ' Or type "TIN[]"
                        SurLst.Add(SurNam, "TIN")
                    End If
                End If
            Next
            ' SetName is given the old full key and the new full key, for example "TIN[ROAD]" to
            ' "TIN[" plus the new key plus "]".
            For Each RenKey As KeyValuePair(Of String, String) In RenLst
                MapObj.SetName(RenKey.Key, RenKey.Value)
            Next
        End If

        ' The message is printed once per call, however many entries were renamed.
        If ChgFlg = True Then EchoString(ActEdt, "DS> One or more surface names were duplicates and were renamed !!!", True)

        ' Make new dictionary ignoring name case
        Dim NamLst As New Dictionary(Of String, String)(StringComparer.CurrentCultureIgnoreCase)
        ' The result uses a current-culture case-insensitive comparer, so ContainsKey("road")
        ' finds "ROAD" in every caller.
        For Each DicItm As KeyValuePair(Of String, String) In SurLst
            NamLst.Add(DicItm.Key, DicItm.Value)
        Next
        GetNameDict = NamLst

    End Function

    ''' <summary>
    ''' Loads SurNam into the cache if needed and returns every point of that surface: grid points,
    ''' or TIN vertices.
    ''' </summary>
    Public Function GetPoints(ByVal SurNam As String) As List(Of Point3d)
        CheckSetCurrent(SurNam)
        GetPoints = New List(Of Point3d)

        Dim SurLst As Dictionary(Of String, String) = GetNameDict()
        If SurLst.Item(SurNam) = "GRID" Then
            GetPoints = CurGrd.GetPoints
        ElseIf SurLst.Item(SurNam) = "TIN" Then
            GetPoints = CurTin.Points
        End If

    End Function

    ''' <summary>
    ''' Same as the overload above, limited to points inside BoxExt, with the filtering done by the
    ''' grid or TIN object.
    ''' </summary>
    Public Function GetPoints(ByVal SurNam As String, ByVal BoxExt As Autodesk.AutoCAD.DatabaseServices.Extents3d) As List(Of Point3d)
        CheckSetCurrent(SurNam)
        GetPoints = New List(Of Point3d)

        Dim SurLst As Dictionary(Of String, String) = GetNameDict()
        If SurLst.Item(SurNam) = "GRID" Then
            GetPoints = CurGrd.GetPoints(BoxExt)
        ElseIf SurLst.Item(SurNam) = "TIN" Then
            GetPoints = CurTin.GetPoints(BoxExt)
        End If

    End Function

    ''' <summary>
    ''' Finds the entry whose ObjectId is SurOid, loads that surface as a fresh object and returns
    ''' its statistics as name/value strings. The result is empty if there is no match.
    ''' </summary>
    Public Function GetStatDict(ByVal SurOid As Autodesk.AutoCAD.DatabaseServices.ObjectId, Optional ByVal ExtSta As Boolean = False) As Dictionary(Of String, String)
        GetStatDict = New Dictionary(Of String, String)

        ' Step down to [MapWorks] Dictionary
        Dim DicOid As ObjectId = SupExtDatabase.ActDbs.NamedObjectsDictionaryId
        Dim DicObj As DBDictionary = DicOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
        If DicObj.Contains("MapWorks") Then             ' Is there a [MapWorks] sub-Dictionary?
            Dim MapOid As ObjectId = DicObj.GetAt("MapWorks")
            Dim MapObj As DBDictionary = MapOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            For Each DicEnt As DictionaryEntry In MapObj
                ' The search stops at the first entry holding SurOid, whatever its prefix, so an
                ' entry with another prefix yields an empty dictionary.
                If DicEnt.Value.Equals(SurOid) Then        ' Is it the ObjectId we want to select ?
                    Dim EntKey As String = DicEnt.Key.ToString
                    If EntKey.Contains("[") AndAlso EntKey.Contains("]") Then
                        Dim FilNam As String = Extract(EntKey, "[", "]")
                        If EntKey.StartsWith("GRD[") Then     ' If type "GRD[]" read Grid Stats
                            Dim Grd As New GridSurface
                            Grd.LoadGrid(EntKey)
                            GetStatDict = Grd.StatDict(ExtSta)
                            Grd = Nothing
                            Exit For
                        ElseIf EntKey.StartsWith("TIN[") Then  ' Or type "TIN[]" read Tin Stats
                            Dim Tin As New TinSurface
                            ' The TIN load flag is the inverse of ExtSta, and ExtSta is also
                            ' passed on to StatDict.
                            Tin.LoadTin(EntKey, Not (ExtSta))
                            GetStatDict = Tin.StatDict(ExtSta)
                            Tin = Nothing
                            Exit For
                        Else
                            Exit For
                        End If
                    End If
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' Fills the ByRef arrays with TIN data for the named surface. A grid is first converted to a
    ''' TIN, so callers get triangles, edges and border in either case.
    ''' </summary>
    Public Sub GetTinData(ByVal SurNam As String, ByRef TinHed As TinSupport.OldHeader, ByRef TinPts() As Autodesk.AutoCAD.Geometry.Point3d, ByRef TinTri() As TinSupport.TinTriangle, ByRef TinEdg() As TinSupport.TinEdge, ByRef BdrPts() As Autodesk.AutoCAD.Geometry.Point3d)
        Dim KeyNam As String = KeyName(SurNam)
        Dim Tin As New TinSurface

        ' The prefix is read from the full key, which KeyName finds without regard to case. If the
        ' key has neither prefix, or the name is unknown, the arrays come from an empty
        ' TinSurface.
        If KeyNam.StartsWith("TIN[") Then
            Tin.LoadTin(KeyNam, False)
        ElseIf KeyNam.StartsWith("GRD[") Then
            EchoString(ActEdt, "DS> Converting Grid to Tin ... ", False)
            Dim Grid As New GridSurface
            Grid.LoadGrid(KeyNam)
            Tin.ConvertGrid(Grid)
            EchoString(ActEdt, "DS> Converting Grid to Tin ... Done.", True)
        End If

        ' Each array is a copy made by ToArray, so the temporary Tin can be dropped afterwards.
        TinPts = Tin.Points.ToArray
        TinTri = Tin.GetTriangleIds.ToArray
        TinEdg = Tin.GetEdges.ToArray
        BdrPts = Tin.GetBorder.ToArray
        TinHed = Tin.GetHeader
        Tin = Nothing

    End Sub

    ''' <summary>
    ''' Looks up the triangle under ChkPnt's X and Y in the cached TIN only, without loading SurNam.
    ''' When no TIN is valid the result stays Nothing.
    ''' </summary>
    Public Function GetTriangleAt(ByVal ChkPnt As Point3d, ByVal SurNam As String) As Triangle
        GetTriangleAt = Nothing

        If CurTin.IsValid Then
            GetTriangleAt = CurTin.FindTriangleAtXY(ChkPnt.X, ChkPnt.Y)
        ElseIf CurGrd.IsValid Then
        End If

    End Function

    ''' <summary>
    ''' Returns the basic triangles of the cached TIN, or an empty list when no TIN is valid; SurNam
    ''' does not select the surface.
    ''' </summary>
    Public Function GetTriangles(ByVal SurNam As String) As List(Of Triangle)
        GetTriangles = New List(Of Triangle)

        If CurTin IsNot Nothing Then
            If CurTin.IsValid Then
                GetTriangles = CurTin.GetTrianglesBasic
            ElseIf CurGrd.IsValid Then
            End If
        End If

    End Function

    ''' <summary>
    ''' Imports a surface file under SurNam, or under the upper-cased file name without extension,
    ''' for example site.xyz gives SITE. The file type is taken from the extension.
    ''' </summary>
    Public Function Import(ByVal FilNam As String, Optional ByVal SurNam As String = "") As Boolean
        Import = False

        If SurNam = "" Then SurNam = Path.GetFileNameWithoutExtension(FilNam).ToUpper
        Dim SurLst As Dictionary(Of String, String) = GetNameDict()
        ' Name clashes are found without regard to case through GetNameDict; a clash prints a
        ' message and returns False.
        If Not SurLst.ContainsKey(SurNam) Then
            If FileType(FilNam) = "GRID" Then
                Import = ImportGrid(FilNam, SurNam, "")
            ElseIf FileType(FilNam) = "TIN" Then
                Import = ImportTin(FilNam, SurNam, "")
            End If
        Else
            EchoString(ActEdt, "DS> Surface Import Error, [" + SurNam + "] Already Exists !!!", True)
        End If

    End Function

    ''' <summary>
    ''' Reads the grid file, stores it in the drawing under SurNam, then creates its drawable
    ''' objects. It returns True once these steps finish; a failure shows up as an exception.
    ''' </summary>
    Public Function ImportGrid(ByVal FilNam As String, ByVal SurNam As String, Optional ByVal SurDes As String = "") As Boolean
        ImportGrid = False

        Dim Grd As New GridSurface

        Grd.LoadFile(FilNam)
        ' The grid is saved before DoDrawables, so it is stored even if drawing fails afterwards.
        Grd.SaveGrid(SurNam)

        ' Dynamic updating is switched off only while the drawables are built, and its earlier
        ' value is restored afterwards; an exception in DoDrawables would skip the restore.
        Dim DynUpd As Boolean = AppSupport.AppDynUpd
        AppSupport.AppDynUpd = False

        Grd.DoDrawables()

        AppSupport.AppDynUpd = DynUpd
        Grd = Nothing

        ImportGrid = True

    End Function

    ''' <summary>
    ''' Like ImportGrid, but for TIN files: the prompt is switched off before loading, and SurDes is
    ''' stored as the surface description before saving.
    ''' </summary>
    Public Function ImportTin(ByVal FilNam As String, ByVal SurNam As String, Optional ByVal SurDes As String = "") As Boolean
        ImportTin = False

        If SurNam = "" Then SurNam = Path.GetFileNameWithoutExtension(FilNam).ToUpper
        Dim Tin As New TinSurface

        ' Let's Do it !!!
        Tin.ShowPrompt(False)
        ' An empty SurNam is replaced by the upper-cased file name before this point, so SaveTin
        ' always receives a name.
        Tin.LoadFile(FilNam)
        Tin.Description = SurDes
        Tin.SaveTin(SurNam)

        Dim DynUpd As Boolean = AppSupport.AppDynUpd
        AppSupport.AppDynUpd = False

        Tin.DoDrawables()

        AppSupport.AppDynUpd = DynUpd
        Tin = Nothing

        ImportTin = True

    End Function

    ''' <summary>
    ''' Returns where the line from PriPnt to SecPnt meets the named surface, loading it into the
    ''' cache if needed. If no cached surface is valid, the result stays at the origin, (0,0,0).
    ''' </summary>
    Public Function Intersection(ByVal SurNam As String, ByVal PriPnt As Point3d, ByVal SecPnt As Point3d) As Point3d
        Intersection = New Point3d()

        If SurNam.Equals(CurNam) = False Then
            Dim SurLst As Dictionary(Of String, String) = GetNameDict()
            If SurLst.ContainsKey(SurNam) Then
                Dim KeyNam As String = KeyName(SurNam)
                If SurLst.Item(SurNam) = "GRID" Then
                    CurTin = New TinSurface
                    CurGrd.LoadGrid(KeyNam)
                ElseIf SurLst.Item(SurNam) = "TIN" Then
                    CurTin.LoadTin(KeyNam, False)
                End If
                CurNam = SurNam
            End If
        End If

        If CurTin.IsValid Then
            Intersection = CurTin.Intersection(PriPnt, SecPnt)
        ElseIf CurGrd.IsValid Then
            Intersection = CurGrd.Intersection(PriPnt, SecPnt)
        End If

    End Function

    ''' <summary>
    ''' Returns the full stored key for a surface name, for example "GRD[Site]" for "site",
    ''' comparing upper-cased names. It returns an empty string when there is no match or no
    ''' MapWorks dictionary.
    ''' </summary>
    Public Function KeyName(ByVal SurNam As String) As String
        KeyName = ""

        ' Step down to [MapWorks] Dictionary
        Dim DicOid As ObjectId = SupExtDatabase.ActDbs.NamedObjectsDictionaryId
        Dim DicObj As DBDictionary = DicOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
        If DicObj.Contains("MapWorks") Then             ' Is there a [MapWorks] sub-Dictionary?
            Dim MapOid As ObjectId = DicObj.GetAt("MapWorks")
            Dim MapObj As DBDictionary = MapOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            For Each DicEnt As DictionaryEntry In MapObj
                Dim EntKey As String = DicEnt.Key.ToString
                If EntKey.Contains("[") AndAlso EntKey.Contains("]") Then   ' Is it a valid key name ?
                    Dim FilNam As String = Extract(EntKey, "[", "]")
                    ' The first matching entry wins; GetNameDict renames duplicates, so after it
                    ' has run a name matches at most one entry.
                    If SurNam.ToUpper = FilNam.ToUpper Then      ' Is it the name we want to select ?
                        KeyName = EntKey
                        Exit For
                    End If
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' Returns the outline of the surface whose entry holds SurOid, loaded as a fresh object. A TIN
    ''' gives its border points, and a grid gives the corners of its extents.
    ''' </summary>
    Public Function OuterBorder(ByVal SurOid As Autodesk.AutoCAD.DatabaseServices.ObjectId) As List(Of Point3d)
        OuterBorder = New List(Of Point3d)

        ' Step down to [MapWorks] Dictionary
        Dim DicOid As ObjectId = SupExtDatabase.ActDbs.NamedObjectsDictionaryId
        Dim DicObj As DBDictionary = DicOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
        If DicObj.Contains("MapWorks") Then             ' Is there a [MapWorks] sub-Dictionary?
            Dim MapOid As ObjectId = DicObj.GetAt("MapWorks")
            Dim MapObj As DBDictionary = MapOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            For Each DicEnt As DictionaryEntry In MapObj
                If DicEnt.Value.Equals(SurOid) Then        ' Is it the ObjectId we want to select ?
                    Dim EntKey As String = DicEnt.Key.ToString
                    If EntKey.Contains("[") AndAlso EntKey.Contains("]") Then
                        Dim FilNam As String = Extract(EntKey, "[", "]")
                        If EntKey.StartsWith("GRD[") Then     ' If type "GRD[]"
                            Dim Grd As New GridSurface
                            Grd.LoadGrid(EntKey)
                            ' Points2D turns the grid's extents box into corner points, so a grid
                            ' outline is always rectangular.
                            OuterBorder = SupExtExtents3d.Points2D(Grd.Extents)
                            Grd = Nothing
                            Exit For
                        ElseIf EntKey.StartsWith("TIN[") Then ' Or type "TIN[]"
                            Dim Tin As New TinSurface
                            Tin.LoadTin(EntKey, False)
                            OuterBorder = Tin.GetBorder()
                            Tin = Nothing
                            Exit For
                        Else
                            Exit For
                        End If
                    End If
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' Reads the points of each listed file without storing a surface, choosing a reader from the
    ''' extension. An empty list, or files matching no filter, give an empty or shorter result.
    ''' </summary>
    Public Function QuickCollect(ByVal FilLst As List(Of String)) As List(Of Point3d)
        QuickCollect = New List(Of Point3d)

        If FilLst.Count > 0 Then
            For Each FilNam As String In FilLst
                ' The type is chosen per file by extension, clouds first; files matching no filter
                ' are skipped.
                If ExtContains(CloudSupport.CldImportFilters, Path.GetExtension(FilNam)) Then
                    ' CloudFile is used in a Using block, so it is disposed even if Import throws;
                    ' the grid and TIN readers are simply released.
                    Using Cld As New CloudFile
                        ' Every class is kept, as the other readers keep every point.
                        Cld.ClassLimits = Enumerable.Range(0, 256).Select(Function(ClsIdx) CByte(ClsIdx)).ToList
                        Cld.Import(FilNam, False)
                        QuickCollect.AddRange(Cld.Points)
                    End Using
                ElseIf ExtContains(GridSupport.GrdImportFilters, Path.GetExtension(FilNam)) Then
                    Dim Grd As New GridFile
                    Grd.Import(FilNam, False)
                    QuickCollect.AddRange(Grd.Points.ToArray)
                    Grd = Nothing
                ElseIf ExtContains(TinSupport.TinImportFilters, Path.GetExtension(FilNam)) Then
                    Dim Tin As New TinFile
                    Tin.Import(FilNam, False)
                    QuickCollect.AddRange(Tin.Points.ToArray)
                    Tin = Nothing
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' Builds a TIN from loose points, saves it under SurNam and draws it inside one transaction.
    ''' It returns True once the steps finish; a failure shows up as an exception.
    ''' </summary>
    Public Function QuickMakeTin(ByVal PntLst As List(Of Point3d), ByVal SurNam As String) As Boolean
        QuickMakeTin = False

        ' Duplicates are purged from the caller's list before Build sees it.
        SupExtPoint3d.PurgeDups(PntLst, False)

        ' The transaction is committed only after SaveTin and DoDrawables, so a failure in either
        ' step discards the whole TIN.
        Using Tra As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim Tin As New TinSurface

            Tin.Name = SurNam

            Tin.SetPoints(PntLst)
            Tin.Build(True)
            Tin.SaveTin(SurNam)
            Tin.DoDrawables()
            Tin = Nothing

            Tra.Commit()
        End Using

        ' USERS4 is set only after the commit.
        Application.SetSystemVariable("USERS4", "Surfaces")

        Return True

    End Function

    ''' <summary>
    ''' Builds a TIN from ready-made triangles, with no triangulation: corners become one point list
    ''' and each triangle becomes three indexes into it. For example, two triangles sharing an edge
    ''' give 6 corners, 4 points after purging, and index triples such as (0,1,2) and (1,3,2).
    ''' </summary>
    Public Function QuickMakeTin(ByVal TriLst As List(Of Triangle), ByVal SurNam As String) As Boolean
        QuickMakeTin = False

        ' All corners are gathered, rounded to 6 decimals, and duplicates purged first, so a
        ' vertex shared by several triangles gets one index.
        Dim PntLst As New List(Of Point3d)
        For Each Tri As Triangle In TriLst
            PntLst.AddRange(Tri.Points.Select(Function(P) SupExtPoint3d.Rounded(P, 6)))
        Next
        SupExtPoint3d.PurgeDups(PntLst, False)

        Dim TriTri As TinSupport.TinTriangle
        Dim TriIdx As New List(Of TinSupport.TinTriangle)

        ' Each corner is rounded again to 6 decimals before IndexOf, so it compares equal to the
        ' rounded copy in PntLst.
        For Each Tri As Triangle In TriLst
            TriTri = Nothing
            ' The lookups use points rounded to 6 decimals, the form the corners were gathered in.
            TriTri.Id1 = PntLst.IndexOf(SupExtPoint3d.Rounded(Tri.PointA, 6))
            TriTri.Id2 = PntLst.IndexOf(SupExtPoint3d.Rounded(Tri.PointB, 6))
            TriTri.Id3 = PntLst.IndexOf(SupExtPoint3d.Rounded(Tri.PointC, 6))
            TriIdx.Add(TriTri)
        Next

        ' Let's make some Surface Objects
        Using Tra As Transaction = ActDbs.TransactionManager.StartTransaction

            Dim Tin As New TinSurface

            Tin.Description = ""
            Tin.SetPoints(PntLst)
            Tin.SetTriangleIds(TriIdx)
            ' The TIN is marked valid by hand because its triangles were supplied rather than
            ' built.
            Tin.IsValid = True

            Tin.ShowPrompt(False)
            Tin.SaveTin(SurNam)
            Tin.DoDrawables()

            Tin = Nothing

            Tra.Commit()
        End Using

        Application.SetSystemVariable("USERS4", "Surfaces")
        QuickMakeTin = True
    End Function

    ''' <summary>
    ''' Renames the surface OldNam to NewNam, keeping the type prefix. It returns False if NewNam
    ''' already exists (case-insensitive) or if no key equals OldNam's key. For example, "TIN[ROAD]"
    ''' renamed to HWY becomes "TIN[HWY]".
    ''' </summary>
    Public Function Rename(ByVal OldNam As String, ByVal NewNam As String) As Boolean
        Rename = False

        Dim SurLst As Dictionary(Of String, String) = GetNameDict()
        ' The MapWorks dictionary is opened for write unconditionally, so callers rely on it
        ' existing.
        If SurLst.ContainsKey(NewNam) = False Then
            Dim SurKey As String = KeyName(OldNam)

            ' Step down to [MapWorks] Dictionary
            Dim DicOid As ObjectId = SupExtDatabase.ActDbs.NamedObjectsDictionaryId
            Dim DicObj As DBDictionary = DicOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            Dim MapOid As ObjectId = DicObj.GetAt("MapWorks")
            Dim MapObj As DBDictionary = MapOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            For Each DicEnt As DictionaryEntry In MapObj
                ' The loop stops right after SetName, so the renamed dictionary is not enumerated
                ' any further.
                If DicEnt.Key.ToString.Equals(SurKey) Then
                    Dim EntKey As String = DicEnt.Key.ToString
                    Dim EntVal As ObjectId = DicEnt.Value

                    ' Replace Current Name with New Name, as stored between the brackets
                    Dim NewKey As String = EntKey.Replace("[" & Extract(EntKey, "[", "]") & "]", "[" & NewNam & "]")
                    MapObj.SetName(EntKey, NewKey)

                    Rename = True
                    Exit For
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' Deletes the MapWorks entry whose bracketed name matches SurNam, ignoring case. It returns
    ''' False when GetNameDict does not list the name.
    ''' </summary>
    Public Function Remove(ByVal SurNam As String) As Boolean
        Remove = False

        Dim SurLst As Dictionary(Of String, String) = GetNameDict()
        If SurLst.ContainsKey(SurNam) Then
            Dim DicOid As ObjectId = SupExtDatabase.ActDbs.NamedObjectsDictionaryId
            Dim DicObj As DBDictionary = DicOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            If DicObj.Contains("MapWorks") = True Then             ' Is there a [MapWorks] sub-Dictionary?
                Dim MapOid As ObjectId = DicObj.GetAt("MapWorks")
                Dim MapObj As DBDictionary = MapOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                For Each DicEnt As DictionaryEntry In MapObj
                    Dim EntKey As String = DicEnt.Key.ToString
                    If EntKey.Contains("[") AndAlso EntKey.Contains("]") Then
                        Dim FilNam As String = Extract(EntKey, "[", "]")
                        If FilNam.ToUpper = SurNam.ToUpper Then
                            ' The dictionary is upgraded to write only when a match is found, and
                            ' the loop exits right after Remove because the enumerated collection
                            ' has changed.
                            MapObj.UpgradeOpen()
                            MapObj.Remove(EntKey)
                            Remove = True
                            Exit For
                        End If
                    End If
                Next
            End If
        End If

    End Function

    ''' <summary>
    ''' Builds a profile along the polyline PntLst: the input points, with every crossing of a
    ''' surface cell edge inserted between each pair, all carrying surface elevations. For input
    ''' points P0, P1 and P2 the result is P0, the crossings on P0-P1, P1, the crossings on P1-P2,
    ''' then P2.
    ''' </summary>
    Public Function Samples(ByVal SurNam As String, ByVal PntLst As List(Of Point3d)) As List(Of Point3d)
        Samples = New List(Of Point3d)

        Dim CurPnt As New Point3d
        Dim CurElv As Double = 0

        Dim SurLst As Dictionary(Of String, String) = GetNameDict()

        If SurLst.ContainsKey(SurNam) Then
            ' ElevatePoints is called first, which also loads SurNam into the cache, so CurGrd or
            ' CurTin below belong to this surface.
            ElevatePoints(PntLst, SurNam)

            Dim IntLst As New List(Of List(Of Point3d))

            ' Each cell is turned into a closed ring by repeating its first point, so the edge
            ' loop below also tests the closing edge. A quadrangle gives 4 edges and a triangle 3.
            If SurLst.Item(SurNam) = "GRID" Then
                Dim QuaLst As List(Of Quadrangle)
                QuaLst = CurGrd.Quadrangles
                For Each Qua In QuaLst
                    Dim QuaPnt As List(Of Point3d) = Qua.Points
                    QuaPnt.Add(QuaPnt(0))
                    IntLst.Add(QuaPnt)
                Next
            ElseIf SurLst.Item(SurNam) = "TIN" Then
                Dim TriLst As List(Of Triangle)
                TriLst = CurTin.Triangles(0.0#)
                For Each Tri In TriLst
                    Dim TriPnt As List(Of Point3d) = Tri.Points
                    TriPnt.Add(TriPnt(0))
                    IntLst.Add(TriPnt)
                Next
            End If

            ' Point 0 adds no crossings; each later point first adds the crossings of the segment
            ' that ends at it.
            For PntCnt As Integer = 0 To PntLst.Count - 1
                If (PntCnt > 0 AndAlso PntCnt < PntLst.Count) Then
                    Dim SegLst As New List(Of Point3d)
                    For Each IntSeg As List(Of Point3d) In IntLst
                        For IntCnt = 0 To IntSeg.Count - 2
                            ' Only crossings for which PntIntDirDir returns 1 are kept. Each is
                            ' given the elevation of the cell edge at that spot, and CheckAdd
                            ' collects it in SegLst.
                            If PntIntDirDir(PntLst.Item(PntCnt - 1), PntLst.Item(PntCnt + 0), IntSeg.Item(IntCnt + 0), IntSeg.Item(IntCnt + 1), CurPnt) = 1 Then
                                SetElevOnGrade(CurPnt, IntSeg.Item(IntCnt + 0), IntSeg.Item(IntCnt + 1))
                                CheckAdd(SegLst, CurPnt)
                            End If
                        Next
                    Next
                    ' Crossings are sorted by distance from the last sample, which is the previous
                    ' input point, so they run in order along the segment.
                    SortByDist(SegLst, Samples.Item(Samples.Count - 1))
                    For Each SegPnt In SegLst
                        Samples.Add(SegPnt)
                    Next
                End If
                ' The input point is appended after its crossings, so it becomes the start for
                ' measuring the next segment.
                Samples.Add(PntLst.Item(PntCnt))
            Next PntCnt
        End If

    End Function

    ''' <summary>
    ''' Shared loader used by GetPoints: it reloads the cache only when SurNam differs from CurNam
    ''' (case-sensitive) and is a known surface name. An unknown name leaves the cache as it was.
    ''' </summary>
    Private Sub CheckSetCurrent(ByVal SurNam As String)
        If SurNam.Equals(CurNam) = False Then
            Dim SurLst As Dictionary(Of String, String) = GetNameDict()
            If SurLst.ContainsKey(SurNam) Then
                Dim KeyNam As String = KeyName(SurNam)
                If SurLst.Item(SurNam) = "GRID" Then
                    CurTin = New TinSurface
                    CurGrd.LoadGrid(KeyNam)
                ElseIf SurLst.Item(SurNam) = "TIN" Then
                    CurTin.LoadTin(KeyNam, False)
                End If
                CurNam = SurNam
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds an MText label at ConPnt whose text is a field showing its own insertion point, so
    ''' moving the label updates the value shown. It returns the new label's ObjectId, and needs the
    ''' active transaction and model space.
    ''' </summary>
    Public Function ConLabGenerate(ByVal ConPnt As Autodesk.AutoCAD.Geometry.Point3d, ByVal RotAng As Double, Optional ByVal MtxAtt As Integer = 5) As ObjectId

        ConLabGenerate = ObjectId.Null

        ' Define Initial Variables
        Dim DecPlc As Integer = 0
        ' The number of decimals follows the rounded Z, assuming a period as decimal separator.
        ' For example, 123.4567 gives "123.457" and 3 decimals, and 100.0 gives "100" and 0.
        Dim TxtStr As String = Math.Round(ConPnt.Z, 3).ToString
        If TxtStr.Contains(".") Then DecPlc = TxtStr.Length - TxtStr.IndexOf(".") - 1

        ' Fix for Upside down rotation
        If Math2Azimuth(RotAng) > 180.0# Then
            ' Adding pi turns a label that would read upside down the other way round. Attachments
            ' 4 and 6 (middle-left and middle-right) are swapped, so the text stays on the same
            ' side of the point, and the default 5 (middle-center) is unchanged.
            RotAng += Math.PI
            If MtxAtt = 6 Then
                MtxAtt = 4
            ElseIf MtxAtt = 4 Then
                MtxAtt = 6
            End If
        End If

        ' Generate Initial Contour-Label
        Dim CurTxt As New Autodesk.AutoCAD.DatabaseServices.MText
        ' The placeholder contents are set only until the field below replaces them; the
        ' background fill masks what lies behind the label.
        CurTxt.SetDatabaseDefaults()
        CurTxt.TextHeight = TextSize(ActEdt)
        CurTxt.Location = ConPnt
        CurTxt.Rotation = RotAng
        CurTxt.Attachment = MtxAtt
        CurTxt.Contents = "???"
        CurTxt.BackgroundFill = True
        CurTxt.BackgroundScaleFactor = 1.4
        CurTxt.UseBackgroundColor = True
        ActMod.AppendEntity(CurTxt)
        ActTrn.AddNewlyCreatedDBObject(CurTxt, True)

        ' Make it a Field Value
        Dim ObjStr As String = CurTxt.ObjectId.ToString.Replace("(", "").Replace(")", "")
        ' The object's ObjectId text is stripped of its parentheses, then placed between the two
        ' halves of the field code. The decimal count from above is appended to the format part.
        Dim FldStr1 As String = "%<\AcObjProp.16.2 Object(%<\_ObjId "
        Dim FldStr2 As String = ">%).InsertionPoint \f " + InQuotes("%lu2%pt4%pr" + DecPlc.ToString, """") + ">%"
        SetTextAsField(CurTxt, FldStr1 & ObjStr & FldStr2)

        ' Read back the ObjectId
        ConLabGenerate = CurTxt.ObjectId

    End Function

    ''' <summary>
    ''' Collects the points of each entity that carries xdata for AppNam, keyed by its second xdata
    ''' value as an Integer. LayNam is an optional comma-separated list of layers, such as
    ''' "ROAD,curb", compared in upper case.
    ''' </summary>
    Public Function GetTaggedData(ByVal ObjLst As List(Of ObjectId), ByVal AppNam As String, Optional ByVal LayNam As String = "") As List(Of KeyValuePair(Of Integer, List(Of Point3d)))
        GetTaggedData = New List(Of KeyValuePair(Of Integer, List(Of Point3d)))

        Dim LayLst As New List(Of String)
        If IsValid(LayNam) Then LayLst.AddRange(LayNam.ToUpper.Split(","c))

        ' If the drawing has no registered AppNam, the result is empty.
        If SupExtDatabase.HasAppId(SupExtDatabase.ActDbs, AppNam) Then
            Dim OidLst As New List(Of ObjectId)
            If ObjLst IsNot Nothing Then
                If ObjLst.Count > 0 Then OidLst.AddRange(ObjLst.ToArray)
            Else
                ' When ObjLst is Nothing, every entity with AppNam xdata is selected through group
                ' code 1001. An empty ObjLst that is not Nothing selects nothing.
                Dim FltLst As New List(Of TypedValue)
                FltLst.Add(New TypedValue(1001, AppNam))
                Dim SelFlt As New SelectionFilter(FltLst.ToArray)
                Dim SelRes As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(FltLst.ToArray))
                If SelRes.Value IsNot Nothing Then OidLst.AddRange(SelRes.Value.GetObjectIds)
            End If

            For Each CurOid As ObjectId In OidLst
                Dim XdtTyp() As Short = Nothing
                Dim XdtVal() As Object = Nothing
                Dim CurEnt As Entity = CurOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim UseEnt As Boolean = True
                ' The layer filter applies to entities from both sources, both from ObjLst and
                ' from the selection.
                If IsValid(LayNam) Then UseEnt = LayLst.Contains(CurEnt.Layer.ToUpper)
                If UseEnt Then
                    If SupExtEntity.XdataGet(CurEnt, AppNam, XdtTyp, XdtVal) Then
                        Dim EntPnt As List(Of Point3d) = SupExtEntity.Points(CurEnt, 0.0#)
                        ' CInt fails if the value at index 1 cannot be converted to Integer. The
                        ' entity's points come from SupExtEntity.Points with a 0 tolerance.
                        GetTaggedData.Add(New KeyValuePair(Of Integer, List(Of Point3d))(CInt(XdtVal(1)), EntPnt))
                    End If
                End If
            Next
        End If

    End Function

End Module
