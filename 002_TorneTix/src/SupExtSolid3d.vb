' Converts a 3D solid into a list of triangles by exporting it to a binary STL file in the temp
' folder and reading the facets back. StlOutCapable gates the export on the host product and its
' major version. If that check fails or no file appears, an empty list is returned. The fixed temp
' file is deleted before the export and again after reading.
Option Explicit On
Option Strict On

Imports System.Runtime.CompilerServices

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' This module contains AutoCAD Solid extensions.
''' </summary>
''' <remarks></remarks>
Public Module SupExtSolid3d

    ''' <summary>
    ''' Returns a list of triangles from a solid3d.
    ''' 
    ''' BricsCAD does not support a generic STL export.  it is also horribly broken with regards to solid3d.  IE import.
    ''' </summary>
    ''' <param name="SolObj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()> _
    Function ToTriangles(ByVal SolObj As DatabaseServices.Solid3d) As List(Of Triangle)
        Dim TriLst As New List(Of Triangle)

        If StlOutCapable() Then
            Dim TmpLctStl As String = System.IO.Path.GetTempPath & "tempfile.stl"
            ' Clearing any leftover file first means the Exists check below only succeeds for a
            ' file written by this export.
            System.IO.File.Delete(TmpLctStl)

            SolObj.StlOut(TmpLctStl, False)

            If System.IO.File.Exists(TmpLctStl) Then
                Dim XCrd As Single
                Dim YCrd As Single
                Dim ZCrd As Single
                Dim IntCnt1 As UInt32
                Dim IntCnt2 As Int16
                Dim PntLst As List(Of Geometry.Point3d)

                Using BinRdr As System.IO.BinaryReader = _
                    New System.IO.BinaryReader(System.IO.File.Open(TmpLctStl, System.IO.FileMode.Open, System.IO.FileAccess.Read))

                    ' Binary STL starts with an 80-byte header, followed by the 32-bit triangle
                    ' count.
                    BinRdr.BaseStream.Seek(80, System.IO.SeekOrigin.Begin)

                    'count or number of triangles
                    Dim TriCnt As Integer = BinRdr.ReadInt32

                    For IntCnt1 = 1 To CUInt(TriCnt)
                        ' Skips the facet normal, which is three 4-byte singles (12 bytes); only
                        ' the vertices are kept.
                        BinRdr.BaseStream.Seek(12, System.IO.SeekOrigin.Current)

                        PntLst = New List(Of Geometry.Point3d)

                        For IntCnt2 = 1 To 3
                            XCrd = BinRdr.ReadSingle
                            YCrd = BinRdr.ReadSingle
                            ZCrd = BinRdr.ReadSingle

                            PntLst.Add(New Geometry.Point3d(XCrd, YCrd, ZCrd))
                        Next

                        TriLst.Add(New Triangle(PntLst.Item(0), PntLst.Item(1), PntLst.Item(2), 0))

                        ' Skips the 2-byte attribute field, so each record is 12 + 36 + 2 = 50
                        ' bytes and the next read starts at the next facet.
                        BinRdr.BaseStream.Seek(2, System.IO.SeekOrigin.Current)
                    Next
                    BinRdr.Close()

                End Using

                System.IO.File.Delete(TmpLctStl)
            End If
        End If

        Return TriLst
    End Function

    Function StlOutCapable() As Boolean
        ' AutoCAD qualifies at any version, while BricsCAD needs major version 20 or higher and
        ' IntelliCAD needs 10 or higher.
        If ProductType(ActEdt) = ProductEnum.AutoCAD Then
            Return True
        ElseIf ProductType(ActEdt) = ProductEnum.BricsCAD AndAlso VersionTrue(ActEdt).Major >= 20 Then
            Return True
        ElseIf ProductType(ActEdt) = ProductEnum.IntelliCAD AndAlso VersionTrue(ActEdt).Major >= 10 Then
            Return True
        Else
            Return False
        End If
    End Function

End Module
