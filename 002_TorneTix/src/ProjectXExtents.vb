Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class ProjectX

  ''' <summary>
  ''' Replaces the extents by the box around its two corners transformed, as
  ''' Project.TransformExtents does for a pair of system names.
  ''' </summary>
  Public Sub TransformExtents(ByRef PrjExt As Extents3d)
    Dim PntLst As New List(Of Point3d) From {PrjExt.MinPoint, PrjExt.MaxPoint}
    TransformList(PntLst)
    Dim OutExt As New Extents3d
    OutExt.AddPoint(PntLst(0))
    OutExt.AddPoint(PntLst(1))
    PrjExt = OutExt
  End Sub

End Class
