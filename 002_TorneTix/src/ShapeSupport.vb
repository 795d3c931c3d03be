''' <summary>
''' Maps integer shape codes to the ShapeType members that carry the same values, and maps class
''' names to such codes. ShapeIntType returns Null for any unlisted code, such as 2 or 4.
''' </summary>
Public Module ShapeSupport

    Public Enum ShapeType
        [Null] = 0
        Point = 1
        Polyline = 3
        Polygon = 5
        PointZ = 11
        PolylineZ = 13
        PolygonZ = 15
        PointM = 21
        PolylineM = 23
        PolygonM = 25
    End Enum

    Public Function ShapeIntType(ByVal ShpTyp As Integer) As ShapeType

        Select Case ShpTyp
            Case 1
                Return ShapeType.Point
            Case 3
                Return ShapeType.Polyline
            Case 5
                Return ShapeType.Polygon
            Case 11
                Return ShapeType.PointZ
            Case 13
                Return ShapeType.PolylineZ
            Case 15
                Return ShapeType.PolygonZ
            Case 21
                Return ShapeType.PointM
            Case 23
                Return ShapeType.PolylineM
            Case 25
                Return ShapeType.PolygonM
            Case Else
                Return ShapeType.Null
        End Select

    End Function

    Function TypeByClass(ByVal ClsNam As String) As Integer

        ' Any class name other than the two listed returns 0; both listed names return 11, the
        ' PointZ code.
        TypeByClass = 0
        Select Case ClsNam
            Case "AeccDbCogoPoint"
                TypeByClass = 11
            Case "AcDbBlockReference"
                TypeByClass = 11
            Case Else
                Dim HldInt As Integer = 0
        End Select

    End Function

End Module
