Imports System.Math

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>Helpers for raster image references.</summary>
Public NotInheritable Class SupExtRasterRef

    Private Sub New()
    End Sub

    ''' <summary>The image's four corners: origin, along its width, the far corner, along its height.</summary>
    Public Shared Function Corners(ByVal ImgRef As RasterImage) As List(Of Point3d)
        Dim ImgOri As CoordinateSystem3d = ImgRef.Orientation
        Return New List(Of Point3d) From {ImgOri.Origin, ImgOri.Origin + ImgOri.Xaxis,
                                          ImgOri.Origin + ImgOri.Xaxis + ImgOri.Yaxis, ImgOri.Origin + ImgOri.Yaxis}
    End Function

    ''' <summary>
    ''' The pixel of the image under a drawing point: column from the left, row from the top, held
    ''' within the image.
    ''' </summary>
    Public Shared Function PixelCoord(ByVal ImgRef As RasterImage, ByVal DwgPnt As Point3d) As System.Drawing.Point
        Dim ImgOri As CoordinateSystem3d = ImgRef.Orientation
        Dim ImgSiz As Vector2d = ImgRef.ImageSize(True)
        Dim RelVec As Vector3d = DwgPnt - ImgOri.Origin
        ' The part of the point along each side, as a fraction of that side.
        Dim ParU As Double = RelVec.DotProduct(ImgOri.Xaxis) / ImgOri.Xaxis.LengthSqrd
        Dim ParV As Double = RelVec.DotProduct(ImgOri.Yaxis) / ImgOri.Yaxis.LengthSqrd
        Dim ColIdx As Integer = CInt(Floor(ParU * ImgSiz.X))
        Dim RowIdx As Integer = CInt(Floor((1 - ParV) * ImgSiz.Y))
        ColIdx = Max(0, Min(CInt(ImgSiz.X) - 1, ColIdx))
        RowIdx = Max(0, Min(CInt(ImgSiz.Y) - 1, RowIdx))
        Return New System.Drawing.Point(ColIdx, RowIdx)
    End Function

End Class
