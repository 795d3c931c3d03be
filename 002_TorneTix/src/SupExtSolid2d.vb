Option Explicit On
Option Strict On

Imports Autodesk.AutoCAD

''' <summary>
''' This module contains AutoCAD Solid extensions.
''' </summary>
''' <remarks></remarks>
Public Module SupExtSolid2d
    ''' <summary>
    ''' Returns True if the 2d solid is a triangle.
    ''' </summary>
    ''' <param name="SolObj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function IsTriangle(ByVal SolObj As DatabaseServices.Solid) As Boolean
        ' Coincident corners collapse in the unique list, so a four-corner shape with one repeated
        ' corner counts as a triangle.
        Return UniquePoints(SolObj).Count = 3
    End Function

    ''' <summary>
    ''' Returns a list of the 4 possible points of the solid.
    ''' </summary>
    ''' <param name="SolObj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Function GetCorners(ByVal SolObj As DatabaseServices.Solid) As List(Of Geometry.Point3d)
        Dim PntLst As New List(Of Geometry.Point3d)

        ' Vertices 2 and 3 are swapped so the list follows the outline in order; SetCorners
        ' applies the same swap, so the two round-trip.
        PntLst.Add(SolObj.GetPointAt(0))
        PntLst.Add(SolObj.GetPointAt(1))
        PntLst.Add(SolObj.GetPointAt(3))
        PntLst.Add(SolObj.GetPointAt(2))

        Return PntLst
    End Function

    ''' <summary>
    ''' Sets the solid's 4 possible points.
    ''' </summary>
    ''' <param name="SolObj"></param>
    ''' <param name="PntLst"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Sub SetCorners(ByVal SolObj As DatabaseServices.Solid, _
                   ByVal PntLst As List(Of Geometry.Point3d))

        ' The list needs at least four points; items 3 and 2 go back to vertices 2 and 3, which
        ' undoes the order from GetCorners.
        SolObj.SetPointAt(0, PntLst.Item(0))
        SolObj.SetPointAt(1, PntLst.Item(1))
        SolObj.SetPointAt(2, PntLst.Item(3))
        SolObj.SetPointAt(3, PntLst.Item(2))

    End Sub

    ''' <summary>
    ''' Returns a list of the unique 3d points of the solid.
    ''' </summary>
    ''' <param name="SolObj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function UniquePoints(ByVal SolObj As DatabaseServices.Solid) As List(Of Geometry.Point3d)
        Dim PntLst As New List(Of Geometry.Point3d)

        For IntCnt2 As Integer = 0 To 3
            With SolObj
                PntLst.Add(.GetPointAt(CShort(IntCnt2)))
            End With
        Next IntCnt2

        SupExtPoint3d.PurgeDups(PntLst, False)

        Return PntLst
    End Function

End Module
