' Turns surface files into AutoCAD geometry and back, and works out triangle topology.
' ReadGridFile and ReadTinFile import through GridFile and TinFile and copy the results into ByRef
' header and array arguments, returning True on success. ReadFaces and ReadTriangles rely on them
' to build Face and Triangle lists. WriteGridFile and WriteTinFile copy a header and arrays the
' other way and export them. TinEdgeSet and TinGetNeighbors match edges by storing each one as an
' ascending (low, high) index pair, so two triangles that share an edge match whatever their
' winding.
Option Explicit On
Option Strict On

Imports System.Collections.Generic
Imports DotNetSupp

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Module ComSurFileIO

#Region "TRIANGULATION INFORMATION"

	''' <summary>
	''' One entry per triangle: the index of the triangle across each edge, or -1 when there is
	''' none. Id1 is the edge Id1–Id2, Id2 is the edge Id2–Id3 and Id3 is the edge Id3–Id1, as
	''' filled by TinGetNeighbors.
	''' </summary>
	Public Structure TinNeighbor
		Public Id1 As Integer
		Public Id2 As Integer
		Public Id3 As Integer
	End Structure

#End Region

    ''' <summary>
    ''' Builds one four-corner Face for each grid cell whose four corner nodes all differ from
    ''' NulVal. A cell with any null corner is left out. Rows step northward from NorMin and columns
    ''' step eastward from EasMin. A grid of 3 rows by 4 columns of nodes yields at most 2 × 3 = 6
    ''' faces.
    ''' </summary>
    Public Function ReadFaces(ByVal FilNam As String) _
        As List(Of Face)

        ' *************************************************************************************************
        ' Purpose: Read faces from grid file
        ' *************************************************************************************************

        Dim curnor As Double
        Dim GrdArr As Double(,)

        Dim FacLst As New List(Of Face)
        Dim GrdHed As New GridSupport.GridHeader
        GrdArr = Nothing

        ' Read grid file
        Call ComSurFileIO.ReadGridFile(FilNam, GrdHed, GrdArr, False)

        ' Store northing
        curnor = GrdHed.NorMin

        ' Loop through northing
        Dim iCelRow As Integer
        ' The last row index is NumRow - 2 because each cell also reads row iCelRow + 1. Going one
        ' row further would index past the array.
        For iCelRow = 0 To GrdHed.NumRow - 2

            ' Get easting
            Dim cureas As Double = GrdHed.EasMin

            ' Loop through easting
            Dim iCelCol As Integer
            ' Stops at NumCol - 2 for the same reason. cureas advances after every cell, including
            ' skipped ones, so each coordinate stays tied to its column index.
            For iCelCol = 0 To GrdHed.NumCol - 2

                ' Check elevation
                If GrdArr(iCelRow, iCelCol) <> GrdHed.NulVal AndAlso
                 GrdArr(iCelRow + 1, iCelCol) <> GrdHed.NulVal AndAlso
                 GrdArr(iCelRow + 1, iCelCol + 1) <> GrdHed.NulVal AndAlso
                 GrdArr(iCelRow, iCelCol + 1) <> GrdHed.NulVal Then

                    ' Define points
                    Dim Pt1 As New Point3d(cureas, curnor, GrdArr(iCelRow, iCelCol))
                    ' The corners go lower-left, upper-left, upper-right, lower-right, and each
                    ' takes its elevation from the matching array node.
                    Dim Pt2 As New Point3d(cureas, curnor + GrdHed.CelHgt, GrdArr(iCelRow + 1, iCelCol))
                    Dim Pt3 As New Point3d(cureas + GrdHed.CelWid, curnor + GrdHed.CelHgt, GrdArr(iCelRow + 1, iCelCol + 1))
                    Dim Pt4 As New Point3d(cureas + GrdHed.CelWid, curnor, GrdArr(iCelRow, iCelCol + 1))

                    ' Create face
                    FacLst.Add(New Face(Pt1, Pt2, Pt3, Pt4, True, True, True, True))

                End If

                ' Increment easting
                cureas += GrdHed.CelWid

            Next iCelCol

            ' Increment northing
            curnor += GrdHed.CelHgt

        Next iCelRow

        ' Return results
        Return FacLst

    End Function


    ''' <summary>
    ''' Resolves each triangle's three point indices into Point3d values. If the file cannot be
    ''' read, the result is an empty list.
    ''' </summary>
    Public Function ReadTriangles(ByVal FilNam As String) As List(Of Triangle)

        ' *************************************************************************************************
        ' Purpose: Read triangles from triangulation file
        ' *************************************************************************************************

        Dim TriLst As New List(Of Triangle)
        Dim TinHed As New TinSupport.OldHeader
        ' These one-element arrays are replaced through the ByRef parameters of ReadTinFile.
        Dim PrcPnt(0) As Point3d
        Dim PrcTri(0) As TinSupport.TinTriangle
        Dim PrcEdg(0) As TinSupport.TinEdge

        ' Read triangulation file
        If ReadTinFile(FilNam, TinHed, PrcEdg, PrcTri, PrcPnt, False) Then

            Dim iPtr As Integer
            ' ReadTinFile sets NumTri to the triangle array's length, so iPtr stays within PrcTri.
            For iPtr = 0 To TinHed.NumTri - 1

                ' Get vertex locations
                Dim Loc1 As Point3d = PrcPnt(PrcTri(iPtr).Id1)
                Dim Loc2 As Point3d = PrcPnt(PrcTri(iPtr).Id2)
                Dim Loc3 As Point3d = PrcPnt(PrcTri(iPtr).Id3)

                ' Add triangle
                TriLst.Add(New Triangle(Loc1, Loc2, Loc3, 0))

            Next iPtr

        End If

        ' Return results
        Return TriLst

    End Function

    ''' <summary>
    ''' Merges the grid and TIN import filter strings into one alphabetically sorted list.
    ''' </summary>
    Public Function SurImpFmtList() As List(Of String)

        Dim TmpLst As New List(Of String)
        TmpLst.AddRange(GridSupport.GrdImportFilters.ToArray)
        TmpLst.AddRange(TinSupport.TinImportFilters.ToArray)
        TmpLst.Sort()
        Return TmpLst

    End Function

    ''' <summary>
    ''' Finds the first filter whose text contains FilExt, ignoring case, and returns the trimmed
    ''' text before its "(". Subtracting 2 drops both the parenthesis and the space before it: for
    ''' "Abc (*.abc)", "(" is at position 5, so Mid takes 3 characters, "Abc". With no match, the
    ''' result is an empty string.
    ''' </summary>
    Public Function SurImpFmtDesc(ByVal FilExt As String) As String

        Dim ReqVal As String = ""
        For Each CurStr As String In SurImpFmtList()
            If CurStr.ToUpper.Contains(FilExt.ToUpper) = True Then
                Dim iInd As Short = CShort(InStr(CurStr, "("))
                ReqVal = Mid$(CurStr, 1, iInd - 2).Trim
                Exit For
            End If
        Next CurStr
        Return ReqVal

    End Function

    ''' <summary>
    ''' On a valid import, fills GrdHed and GrdArr and returns True. Extents X, Y and Z become
    ''' easting, northing and elevation. On failure, both ByRef arguments are left as passed and the
    ''' result is False. HdrOnl is passed on to GridFile.Import.
    ''' </summary>
    Public Function ReadGridFile(ByVal FilNam As String,
     ByRef GrdHed As GridSupport.GridHeader,
     ByRef GrdArr As Double(,),
     Optional ByVal HdrOnl As Boolean = False) As Boolean

        Dim ValStr As Boolean = False
        Dim TmpGrd As New GridFile
        TmpGrd.Import(FilNam, HdrOnl)
        If TmpGrd.IsValid = True Then
            With TmpGrd
                GrdHed.CelHgt = .CellHeight
                GrdHed.CelWid = .CellWidth
                GrdHed.CreNam = .Creator
                GrdHed.DatTim = .DateTime
                GrdHed.DesStr = .Description
                GrdHed.EasMin = .Extents.MinPoint.X
                GrdHed.EasMax = .Extents.MaxPoint.X
                GrdHed.ElvMin = .Extents.MinPoint.Z
                GrdHed.ElvMax = .Extents.MaxPoint.Z
                GrdHed.NorMin = .Extents.MinPoint.Y
                GrdHed.NorMax = .Extents.MaxPoint.Y
                GrdHed.NulVal = .NullValue
                GrdHed.NumCol = .ColumnCount
                GrdHed.NumRow = .RowCount
                GrdHed.PrjCod = GenStrings.ToInteger(.ProjectCode)
                GrdHed.Rotate = .Rotation

                ' Grid elevations
                GrdArr = .Elevations

                ' Originals
                GrdHed.HdrVer = 0
                GrdHed.HdrStr = ""
            End With
            ValStr = True
        End If

        ' Clean Up
        TmpGrd = Nothing

        ' Return Value
        Return ValStr

    End Function

    ''' <summary>
    ''' On a valid import, replaces all three arrays with the file's lists and fills TinHed. On
    ''' failure, it echoes an error to the editor, returns False and leaves the ByRef arguments
    ''' untouched.
    ''' </summary>
    Public Function ReadTinFile(ByVal FilNam As String,
                                ByRef TinHed As TinSupport.OldHeader,
                                ByRef TinEdg() As TinSupport.TinEdge,
                                ByRef TinTri() As TinSupport.TinTriangle,
                                ByRef TinPts() As Point3d,
                                Optional ByVal HdrOnl As Boolean = False) As Boolean

        Dim BegTim As Date = Now
        Dim TmpTin As New TinFile
        TmpTin.Import(FilNam, False)

        If TmpTin.IsValid = True Then

            TinPts = TmpTin.Points.ToArray
            TinEdg = TmpTin.Edges.ToArray
            TinTri = TmpTin.Triangles.ToArray
            TinHed.CreNam = TmpTin.Creator
            TinHed.PrjCod = GenStrings.ToInteger(TmpTin.ProjectCode)
            TinHed.DesStr = TmpTin.Description
            TinHed.EasMin = TmpTin.Extents.MinPoint.X
            TinHed.EasMax = TmpTin.Extents.MaxPoint.X
            TinHed.ElvMin = TmpTin.Extents.MinPoint.Z
            TinHed.ElvMax = TmpTin.Extents.MaxPoint.Z
            TinHed.NorMin = TmpTin.Extents.MinPoint.Y
            TinHed.NorMax = TmpTin.Extents.MaxPoint.Y
            TinHed.DatTim = TmpTin.DateTime
            ' The counts come from the arrays just assigned, so the header always agrees with
            ' them; ReadTriangles loops on NumTri.
            TinHed.NumPts = TinPts.Length
            TinHed.NumEdg = TinEdg.Length
            TinHed.NumTri = TinTri.Length

            ' EMPTY ORIGINALS (OldHeader no longer used)
            TinHed.HdrStr = ""
            TinHed.HdrVer = 0

            ' Set return value
            Return True

        End If

        ' Set return value
        SupExtEditor.EchoString(SupExtEditor.ActEdt,
          "DS> Error Occurred Reading TIN File !!!", True)
        GenSystem.DoEvents()
        Return False

    End Function


    ''' <summary>
    ''' Mirrors the field mapping of ReadGridFile in reverse, then exports. The result is True
    ''' whenever Export returns without throwing.
    ''' </summary>
    Public Function WriteGridFile(ByVal FilNam As String,
     ByVal FilOpt As Integer,
     ByVal GrdHed As GridSupport.GridHeader,
     ByVal GrdArr As Double(,)) _
     As Boolean

        Dim TmpGrd As New GridFile
        With GrdHed
            TmpGrd.CellHeight = .CelHgt
            TmpGrd.CellWidth = .CelWid
            TmpGrd.Creator = .CreNam
            TmpGrd.DateTime = .DatTim
            TmpGrd.Description = .DesStr
            TmpGrd.MinPoint = New Point3d(.EasMin, .NorMin, .ElvMin)
            TmpGrd.MaxPoint = New Point3d(.EasMax, .NorMax, .ElvMax)
            TmpGrd.NullValue = .NulVal
            TmpGrd.ColumnCount = .NumCol
            TmpGrd.RowCount = .NumRow
            TmpGrd.ProjectCode = .PrjCod.ToString
            TmpGrd.Rotation = .Rotate
            TmpGrd.Elevations = GrdArr
        End With

        ' Export Grid File
        TmpGrd.Export(FilNam, FilOpt)

        ' Clean Up
        TmpGrd = Nothing

        ' Return Value
        Return True

    End Function


    Public Function WriteTinFile(ByVal FilNam As String,
                                 ByVal FilOpt As Integer,
                                 ByRef TinHed As TinSupport.OldHeader,
                                 ByRef TinEdg() As TinSupport.TinEdge,
                                 ByRef TinTri() As TinSupport.TinTriangle,
                                 ByRef TinPts() As Point3d,
                                 Optional ByVal ProgBar As Object = Nothing) _
                                 As Boolean

        Dim BegTim As Date = Now
        ' TinHed is ByRef, so an invalid description is blanked in the caller's header as well as
        ' in the file.
        If GenStrings.IsValid(TinHed.DesStr) = False Then
            TinHed.DesStr = ""
        End If

        SupExtEditor.EchoString(SupExtEditor.ActEdt,
            "DS> Writing Triangulation File ... ", False)
        GenSystem.DoEvents()

        Dim TmpTin As New TinFile
        Dim TmpMin As New Point3d(TinHed.EasMin,
                                  TinHed.NorMin,
                                  TinHed.ElvMin)
        Dim TmpMax As New Point3d(TinHed.EasMax,
                                  TinHed.NorMax,
                                  TinHed.ElvMax)
        TmpTin.Extents = New Extents3d(TmpMin, TmpMax)
        ' A zero project code and an unset date are not copied, so TinFile keeps its own defaults
        ' for them.
        If TinHed.PrjCod <> 0 Then TmpTin.ProjectCode = TinHed.PrjCod.ToString
        TmpTin.Description = TinHed.DesStr
        If TinHed.DatTim <> Nothing Then TmpTin.DateTime = TinHed.DatTim
        ' The Points and Triangles arrays must not be Nothing, because the List constructor throws
        ' ArgumentNullException on a null source.
        TmpTin.Points = New List(Of Point3d)(TinPts)
        TmpTin.Triangles = New List(Of TinSupport.TinTriangle)(TinTri)

        ' Edges are optional
        If TinEdg IsNot Nothing Then
            TmpTin.Edges = New List(Of TinSupport.TinEdge)(TinEdg)
        End If

        ' Export Triangulation File
        If TmpTin.Export(FilNam, FilOpt) = True Then

            ' The elapsed time prints with three decimals; 1.2345 seconds shows as "1.235
            ' Seconds".
            SupExtEditor.EchoString(SupExtEditor.ActEdt,
                             "DS> Writing Triangulation File ... " & Now.Subtract(BegTim).TotalSeconds.ToString("0.000 Seconds"), True)
            GenSystem.DoEvents()
            Return True

        Else

            SupExtEditor.EchoString(SupExtEditor.ActEdt,
             "DS> Writing Triangulation File ... Error Occurred!", True)
            GenSystem.DoEvents()
            Return False

        End If

    End Function


    ''' <summary>
    ''' Builds the unique edge list from triangle vertex indices. All three edges of each triangle
    ''' are collected as (low, high) pairs, sorted, and runs of equal pairs are collapsed. Int is
    ''' True when a pair appears more than once. For example, triangles (0,1,2) and (2,1,3) give 6
    ''' pairs that collapse to 5 edges, and only (1,2) is interior. PrcEdg and PrcHed.NumEdg are
    ''' replaced; PrcTri is only read.
    ''' </summary>
    Public Sub TinEdgeSet(ByRef PrcHed As TinSupport.OldHeader,
                           ByRef PrcEdg() As TinSupport.TinEdge,
                           ByRef PrcTri() As TinSupport.TinTriangle)

        ' Purpose: Extract Edges from Triangles

        Dim Id1, Id2, Id3 As Integer
        Dim Idx1, Idx2, Idx3 As Integer
        Dim Cnt As Short

        ' Initialize edge comparison structure
        Dim TstEdg As New TinSupport.TinEdge()
        TstEdg.Int = True

        Dim EdgLst As New List(Of TinSupport.TinEdge)
        For Each PrcTin As TinSupport.TinTriangle In PrcTri

            ' Load ids into variables sorted ascending
            Id1 = PrcTin.Id1
            Idx1 = PrcTin.Id2
            If Id1 > Idx1 Then
                ' The swaps put each pair in ascending order, so (2,1) and (1,2) sort next to each
                ' other.
                GenSystem.SwapWith(Of Integer)(Id1, Idx1)
            End If
            Id2 = PrcTin.Id2
            Idx2 = PrcTin.Id3
            If Id2 > Idx2 Then
                GenSystem.SwapWith(Of Integer)(Id2, Idx2)
            End If
            Id3 = PrcTin.Id3
            Idx3 = PrcTin.Id1
            If Id3 > Idx3 Then
                GenSystem.SwapWith(Of Integer)(Id3, Idx3)
            End If

            ' Add edges to edges list
            TstEdg.Id1 = CUInt(Id1)
            TstEdg.Id2 = CUInt(Idx1)
            EdgLst.Add(TstEdg)

            TstEdg.Id1 = CUInt(Id2)
            TstEdg.Id2 = CUInt(Idx2)
            EdgLst.Add(TstEdg)

            TstEdg.Id1 = CUInt(Id3)
            TstEdg.Id2 = CUInt(Idx3)
            EdgLst.Add(TstEdg)
        Next PrcTin

        ' Sort edges list
        EdgLst.Sort(AddressOf TinEdgeComp)

        ' Add dummy edge to end of edges list
        TstEdg.Id1 = CUInt(Integer.MaxValue)
        ' This sentinel sorts after every real edge and differs from the last one. That forces one
        ' more Else pass, which writes out the final run. The sentinel itself is never added to
        ' NewLst.
        TstEdg.Id2 = CUInt(Integer.MaxValue)
        EdgLst.Add(TstEdg)

        ' Create edges list without duplicates
        ' An edge is interior when duplicated
        Dim NewLst As New List(Of TinSupport.TinEdge)
        ' Cnt starts at 0 because the first loop pass compares EdgLst(0) with itself. Later runs
        ' restart at 1 because the mismatching edge is the first of its run. With no triangles,
        ' only the sentinel is present, nothing is emitted, and NumEdg becomes 0.
        Cnt = 0
        Id1 = CInt(EdgLst(0).Id1)
        Id2 = CInt(EdgLst(0).Id2)
        Dim NewEdg As New TinSupport.TinEdge
        For Each TstEdg In EdgLst
            If TstEdg.Id1 = Id1 And TstEdg.Id2 = Id2 Then

                ' Duplicated
                Cnt += 1S

            Else

                ' Add to edges list
                NewEdg.Id1 = CUInt(Id1)
                NewEdg.Id2 = CUInt(Id2)
                ' A count of 2 or more marks an edge shared by triangles; a count of 1 marks a
                ' boundary edge.
                NewEdg.Int = CBool(IIf(Cnt > 1S, True, False))
                NewLst.Add(NewEdg)

                ' Initialize variables for next comparison
                Id1 = CInt(TstEdg.Id1)
                Id2 = CInt(TstEdg.Id2)
                Cnt = 1S

            End If
        Next TstEdg

        ' Return results
        PrcEdg = NewLst.ToArray
        PrcHed.NumEdg = NewLst.Count

    End Sub

    ''' <summary>
    ''' Orders edges by Id1 and then by Id2, both ascending, so List.Sort places identical pairs
    ''' next to each other.
    ''' </summary>
    Private Function TinEdgeComp(ByVal EdgOne As TinSupport.TinEdge, _
                                  ByVal EdgTwo As TinSupport.TinEdge) As Integer

        If EdgOne.Id1 < EdgTwo.Id1 Then

            Return -1

        ElseIf EdgOne.Id1 > EdgTwo.Id1 Then

            ' Set return value
            Return 1

        ElseIf EdgOne.Id2 < EdgTwo.Id2 Then

            ' Set return value
            Return -1

        ElseIf EdgOne.Id2 > EdgTwo.Id2 Then

            ' Set return value
            Return 1

        Else

            ' Set return value
            Return 0

        End If

    End Function

    ''' <summary>
    ''' Returns one TinNeighbor per triangle, at the same index as in TinTri. Each edge is put in
    ''' ascending order and searched across all triangles, which makes the work quadratic: 3 × N
    ''' scans of N triangles.
    ''' </summary>
    Public Function TinGetNeighbors(ByVal TinTri() As TinSupport.TinTriangle) As List(Of TinNeighbor)

        Dim NbrLst As New List(Of TinNeighbor)
        Dim I As Integer
        For I = 0 To TinTri.Length - 1

            ' Get neighbors
            Dim NbrCur As New TinNeighbor
            Dim Id1 As Integer = TinTri(I).Id1
            Dim Id11 As Integer = TinTri(I).Id2
            If Id1 > Id11 Then GenSystem.SwapWith(Of Integer)(Id1, Id11)
            Dim Id2 As Integer = TinTri(I).Id2
            Dim Id21 As Integer = TinTri(I).Id3
            If Id2 > Id21 Then GenSystem.SwapWith(Of Integer)(Id2, Id21)
            Dim Id3 As Integer = TinTri(I).Id3
            Dim Id31 As Integer = TinTri(I).Id1
            If Id3 > Id31 Then GenSystem.SwapWith(Of Integer)(Id3, Id31)
            NbrCur.Id1 = TinGetNeighbor(TinTri, I, Id1, Id11)
            NbrCur.Id2 = TinGetNeighbor(TinTri, I, Id2, Id21)
            NbrCur.Id3 = TinGetNeighbor(TinTri, I, Id3, Id31)
            NbrLst.Add(NbrCur)

        Next I

        Return NbrLst

    End Function


    ''' <summary>
    ''' Returns the index of the first other triangle that has the edge (BegInd, EndInd), or -1.
    ''' BegInd must not exceed EndInd, because candidate edges are put in the same order before
    ''' comparing. SkpInd keeps the triangle from matching itself.
    ''' </summary>
    Private Function TinGetNeighbor(ByVal TinTri() As TinSupport.TinTriangle, _
                            ByVal SkpInd As Integer, _
                            ByVal BegInd As Integer, _
                            ByVal EndInd As Integer) As Integer

        Dim NbrInd As Integer = -1
        Dim I As Integer
        For I = 0 To TinTri.Length - 1
            If I <> SkpInd Then
                Dim Id1 As Integer = TinTri(I).Id1
                Dim Id11 As Integer = TinTri(I).Id2
                If Id1 > Id11 Then GenSystem.SwapWith(Of Integer)(Id1, Id11)
                Dim Id2 As Integer = TinTri(I).Id2
                Dim Id21 As Integer = TinTri(I).Id3
                If Id2 > Id21 Then GenSystem.SwapWith(Of Integer)(Id2, Id21)
                Dim Id3 As Integer = TinTri(I).Id3
                Dim Id31 As Integer = TinTri(I).Id1
                If Id3 > Id31 Then GenSystem.SwapWith(Of Integer)(Id3, Id31)
                If Id1 = BegInd And Id11 = EndInd Then
                    NbrInd = I
                    Exit For
                ElseIf Id2 = BegInd And Id21 = EndInd Then
                    NbrInd = I
                    Exit For
                ElseIf Id3 = BegInd And Id31 = EndInd Then
                    NbrInd = I
                    Exit For
                End If
            End If
        Next I

        ' Set return value
        Return NbrInd

    End Function

End Module
