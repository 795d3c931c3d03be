' Helpers over lists of SurveyPoint. They find and type the extended attribute fields, sort the
' points and resolve duplicate names, look points up by location, ObjectId or name, find the
' numeric range of point names, and collect distinct locations. Analyze builds on FieldList. Audit
' sorts with SvyPntComp, where names that are both numeric compare as integers and all others
' compare as strings. The name "<Auto>" marks an unnamed point.
Option Explicit On
Option Strict On

Imports System.Collections.Generic

Imports DotNetSupp
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Module PointList

    ''' <summary>
    ''' Maps each extended field to String, Double or Integer from the values it holds on all
    ''' points, matching keys without regard to case. Blank values are ignored. For example, "3" and
    ''' "4.5" give Double, "3" and "x" give String, and only blanks give String.
    ''' </summary>
    Public Function Analyze(ByVal PntLst As List(Of SurveyPoint)) _
        As Dictionary(Of String, Type)

        ' Set variables
        Dim AnlDir As Dictionary(Of String, Type) = New Dictionary(Of String, Type)
        Dim ExtLst As List(Of String) = FieldList(PntLst, True)

        ' Evaluate extended fields
        For Each ExtFld As String In ExtLst

            ' Set variables
            Dim AllNum As Boolean = True
            Dim AnyDec As Boolean = False
            Dim NumVal As Integer = 0

            ' Iterate points
            For Each SrvPnt As SurveyPoint In PntLst

                ' Check extended values
                If SrvPnt.Extended IsNot Nothing Then
                    For Each KvpCur As KeyValuePair(Of String, String) In SrvPnt.Extended

                        ' Check current key
                        Dim CurFld As String = KvpCur.Key
                        If CurFld.ToUpper = ExtFld.ToUpper Then

                            ' Get value
                            Dim CurVal As String = KvpCur.Value
                            If GenStrings.IsValid(CurVal) = True Then
                                ' A non-numeric value ends the scan of this point's entries, since
                                ' the field is then fixed as String. Any numeric value containing
                                ' "." upgrades an all-numeric field to Double.
                                If IsNumeric(CurVal) Then

                                    ' Set variables
                                    NumVal += 1
                                    If CurVal.Contains(".") Then
                                        AnyDec = True
                                    End If

                                Else

                                    ' Set variables
                                    AllNum = False

                                    ' Exit for
                                    Exit For

                                End If
                            End If
                        End If
                    Next KvpCur
                End If

            Next SrvPnt

            ' No numeric values at all also falls back to String, so fields that are empty
            ' everywhere are treated as text.
            If AllNum = False Or NumVal = 0 Then

                ' Add string
                AnlDir.Add(ExtFld, GetType(String))

            ElseIf AnyDec = True Then

                ' Add double
                AnlDir.Add(ExtFld, GetType(Double))

            Else

                ' Add integer
                AnlDir.Add(ExtFld, GetType(Integer))

            End If
        Next ExtFld

        ' Set return value
        Analyze = AnlDir

    End Function

    ''' <summary>
    ''' Sorts with SvyPntComp and keeps the first point of each name. Later duplicates are renamed
    ''' "&lt;Auto&gt;" and moved, with the unnamed points, to the end in the order they were met.
    ''' Names 10, 2, 2 and &lt;Auto&gt; end as 2, 10, &lt;Auto&gt; (the former 2) and &lt;Auto&gt;.
    ''' The SurveyPoint objects themselves are changed.
    ''' </summary>
    Public Sub Audit(ByRef PntLst As List(Of SurveyPoint))

        ' Purpose: Ensure that no duplicate points and that unnamed points are at end of list
        ' Set variables
        Dim FndNam As New List(Of String)
        Dim UnnPts As New List(Of SurveyPoint)
        Dim CurPts As New List(Of SurveyPoint)

        ' This will force the sorting of all numerically named points
        PntLst.Sort(AddressOf SvyPntComp)
        For Each FndPnt As SurveyPoint In PntLst
            If FndPnt.Point.Equals("<Auto>") Then
                ' Add unnamed point
                UnnPts.Add(FndPnt)
            ElseIf FndNam.Contains(FndPnt.Point) = False Then
                ' Add point currently not found
                FndNam.Add(FndPnt.Point)
                CurPts.Add(FndPnt)
            Else
                ' Reset point to Auto
                FndPnt.Point = "<Auto>"
                UnnPts.Add(FndPnt)
            End If
        Next FndPnt

        ' Replace point list
        PntLst.Clear()
        PntLst.AddRange(CurPts.ToArray)
        PntLst.AddRange(UnnPts.ToArray)

    End Sub

    ''' <summary>
    ''' In full mode, the six standard names come first in fixed order, followed by every extended
    ''' key found on any point. Only extended-only mode sorts the list, so the standard names keep
    ''' their place at the front.
    ''' </summary>
    Public Function FieldList(ByVal PntLst As List(Of SurveyPoint), _
                              Optional ByVal ExtOnl As Boolean = False) As List(Of String)

        ' Set variables
        Dim CurFld As String

        ' Set return value
        FieldList = New List(Of String)
        If ExtOnl = False Then FieldList.AddRange(New String() {"Point", "Northing", "Easting", "Elevation", "RawDescription", "FullDescription"})

        ' Iterate points
        For Each CurPnt As SurveyPoint In PntLst

            ' Check current extended dictionary
            If CurPnt.Extended IsNot Nothing Then

                With CurPnt.Extended
                    For Each CurKvp As KeyValuePair(Of String, String) In CurPnt.Extended

                        ' Set variables
                        CurFld = CurKvp.Key

                        ' Check current field
                        GenStrings.CheckAdd(FieldList, CurFld)

                    Next
                End With

            End If
        Next CurPnt

        ' Sort list
        If ExtOnl = True Then FieldList.Sort()
    End Function

    ''' <summary>
    ''' Skips points whose Extended is Nothing. It stops at the first point that has a dictionary
    ''' and returns whether that dictionary has entries.
    ''' </summary>
    Public Function HasExtended(ByVal PntLst As List(Of SurveyPoint)) _
                                As Boolean

        ' Set variables
        HasExtended = False

        ' Check extended values
        For Each CurPnt As SurveyPoint In PntLst
            If CurPnt.Extended IsNot Nothing Then
                If CurPnt.Extended.Count > 0 Then
                    HasExtended = True
                End If
                Exit For
            End If
        Next CurPnt

    End Function

    ''' <summary>
    ''' Returns the first index whose Location equals FndLoc within 1e-8, or -1.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function IndexOf(ByVal PntLst As List(Of SurveyPoint), _
                              ByVal FndLoc As Point3d) _
                              As Integer

        ' Set variables
        IndexOf = -1

        ' Seek point list
        For I As Integer = 0 To PntLst.Count - 1

            ' Check current point
            If SupExtMath.PntEqual(PntLst.Item(I).Location, _
                                   FndLoc, _
                                   False, _
                                   0.00000001) = True Then
                ' Return index
                IndexOf = I
                Exit For

            End If
        Next I
    End Function

    ''' <summary>
    ''' This overload is not marked as an extension, so it is called as PointList.IndexOf(list, id).
    ''' It returns the first match, or -1.
    ''' </summary>
    Public Function IndexOf(ByVal PntLst As List(Of SurveyPoint), _
                            ByVal FndOid As ObjectId) _
                            As Integer

        ' Set variables
        IndexOf = -1

        ' Seek point list
        For I As Integer = 0 To PntLst.Count - 1

            ' Check current point
            If PntLst.Item(I).ObjectId.Equals(FndOid) = True Then

                ' Return index
                IndexOf = I
                Exit For

            End If
        Next I
    End Function


    ''' <summary>
    ''' Matches the name exactly and with case, using String.Equals.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function IndexOf(ByVal PntLst As List(Of SurveyPoint), _
                            ByVal FndPnt As String) _
                            As Integer

        ' Set variables
        IndexOf = -1

        ' Seek point list
        For I As Integer = 0 To PntLst.Count - 1

            ' Check current point
            If PntLst.Item(I).Point.Equals(FndPnt) = True Then

                ' Return index
                IndexOf = I
                Exit For

            End If
        Next I
    End Function

    ''' <summary>
    ''' With no matching name, the result is the default Point3d at (0,0,0), which cannot be told
    ''' apart from a real point at the origin.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function LocationOf(ByVal PntLst As List(Of SurveyPoint), _
                               ByVal FndPnt As String) As Point3d

        ' Set variables
        LocationOf = Nothing

        ' Seek point list
        For I As Integer = 0 To PntLst.Count - 1
            If PntLst(I).Point.Equals(FndPnt) = True Then
                LocationOf = PntLst(I).Location
                Exit For
            End If
        Next I
    End Function

    ''' <summary>
    ''' Integer.MaxValue marks "nothing found yet". Names "5", "12" and "A" give 5, while names that
    ''' are all non-numeric give 0.
    ''' </summary>
    Public Function LowNumber(ByVal PntLst As List(Of SurveyPoint)) As Integer

        '  Set Variables
        LowNumber = Integer.MaxValue
        For Each CurPnt As SurveyPoint In PntLst

            '  Check number
            If IsNumeric(CurPnt.Point) Then

                '  Set lowest number
                LowNumber = Math.Min(LowNumber, _
                                     GenStrings.ToInteger(CurPnt.Point))

            End If
        Next CurPnt
        If LowNumber < Integer.MaxValue Then Exit Function
        Return 0

    End Function

    ''' <summary>
    ''' The mirror of LowNumber: names "5", "12" and "A" give 12, and no numeric names give 0.
    ''' </summary>
    Public Function HighNumber(ByVal PntLst As List(Of SurveyPoint)) As Integer

        '  Set Variables
        HighNumber = Integer.MinValue
        For Each CurPnt As SurveyPoint In PntLst

            '  Check number
            If IsNumeric(CurPnt.Point) Then

                '  Set highest number
                HighNumber = Math.Max(HighNumber, _
                                      GenStrings.ToInteger(CurPnt.Point))

            End If
        Next CurPnt
        If HighNumber > Integer.MinValue Then Exit Function
        Return 0

    End Function

    ''' <summary>
    ''' Returns distinct locations in first-seen order. Each point is checked against the list built
    ''' so far.
    ''' </summary>
    Public Function Locations(ByVal PntLst As List(Of SurveyPoint)) As List(Of Point3d)

        '  Set Variables
        Locations = New List(Of Point3d)
        For Each CurPnt As SurveyPoint In PntLst

            '  Add current location
            Dim CurLoc As Point3d = CurPnt.Location
            If Locations.Contains(CurLoc) = False Then
                Locations.Add(CurLoc)
            End If
        Next CurPnt

    End Function

    ''' <summary>
    ''' When both names are numeric, they compare as integers, so "9" comes before "10". Otherwise
    ''' they compare as VB strings, so "9" comes after "10A".
    ''' </summary>
    Public Function SvyPntComp(ByVal PntOne As SurveyPoint, _
                               ByVal PntTwo As SurveyPoint) As Integer

        If IsNumeric(PntOne.Point) AndAlso IsNumeric(PntTwo.Point) Then

            ' Return Value
            If GenStrings.ToInteger(PntOne.Point) < GenStrings.ToInteger(PntTwo.Point) Then
                Return -1
            End If
            If GenStrings.ToInteger(PntOne.Point) = GenStrings.ToInteger(PntTwo.Point) Then
                Return 0
            End If
            Return 1

        Else

            ' Return Value
            If PntOne.Point < PntTwo.Point Then
                Return -1
            End If
            If PntOne.Point = PntTwo.Point Then
                Return 0
            End If
            Return 1

        End If

    End Function

End Module
