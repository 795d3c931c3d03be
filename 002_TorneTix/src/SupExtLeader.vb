Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Extension methods that give AutoCAD Leader and MLeader objects matching BasePoint and TipPoint
''' accessors, so callers read a leader's start and tip the same way for either type.
''' </summary>
Public Module SupExtLeader

    <System.Runtime.CompilerServices.Extension()> _
    Public Function BasePoint(ByVal LeaObj As Leader) As Point3d

        BasePoint = LeaObj.StartPoint

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function TipPoint(ByVal LeaObj As Leader) As Point3d

        TipPoint = LeaObj.EndPoint

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function BasePoint(ByVal MleObj As MLeader) As Point3d

        ' Tries leader index 0 first; if that throws, index 1 is read instead, and an exception
        ' there reaches the caller.
        Try

            BasePoint = MleObj.GetFirstVertex(0)

        Catch ex As Exception

            BasePoint = MleObj.GetFirstVertex(1)

        End Try

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function TipPoint(ByVal MleObj As MLeader) As Point3d

        ' Uses the same index 0 then 1 fallback as BasePoint, but takes the last vertex.
        Try

            TipPoint = MleObj.GetLastVertex(0)

        Catch ex As Exception

            TipPoint = MleObj.GetLastVertex(1)

        End Try

    End Function

End Module
