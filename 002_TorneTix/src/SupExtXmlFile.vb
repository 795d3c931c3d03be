' Converts a GML-style coordinate list held in an XML node into AutoCAD points, using the node's
' srsDimension attribute, read through TryFetch, to group the numbers into 2D or 3D tuples.
Imports DotNetSupp.GenStrings

Public Module SupExtXmlFile
    Public Function Coordinates(ChkNod As Xml.XmlNode) As List(Of Autodesk.AutoCAD.Geometry.Point3d)
        Dim Dimensions As Integer
        Dim RetValue As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
        ' Spaces become commas so either separator splits the text, and RemoveEmptyEntries drops
        ' the empty pieces left by repeated separators.
        Dim CrdStr As String = ChkNod.InnerText.Replace(" ", ",")
        Dim CrdSet As List(Of String) = CrdStr.Split(New Char() {CChar(",")}, StringSplitOptions.RemoveEmptyEntries).ToList()
        ' A missing srsDimension attribute defaults to 2, and if the parsed value is neither 2 nor
        ' 3, no points are added and an empty list is returned.
        Dimensions = ToInteger(TryFetch(ChkNod.Attributes, "srsDimension", "2"))
        If Dimensions = 2 Then
            ' The upper bound skips an incomplete trailing pair, so five values give indices 0 and
            ' 2, two points, and the fifth value is ignored.
            For ScnLng As Integer = 0 To CrdSet.Count - 2 Step 2
                Dim CrdXAxs As Double = ToDouble(CrdSet(ScnLng + 0))
                Dim CrdYAxs As Double = ToDouble(CrdSet(ScnLng + 1))
                RetValue.Add(New Autodesk.AutoCAD.Geometry.Point3d(CrdXAxs, CrdYAxs, 0.0))
            Next
        ElseIf Dimensions = 3 Then
            ' Seven values give indices 0 and 3, two points, and the last value is ignored.
            For ScnLng As Integer = 0 To CrdSet.Count - 3 Step 3
                Dim CrdXAxs As Double = ToDouble(CrdSet(ScnLng + 0))
                Dim CrdYAxs As Double = ToDouble(CrdSet(ScnLng + 1))
                ' Unlike the 2D branch, which sets Z to 0.0, Z here comes from the third value of
                ' each tuple.
                Dim CrdZAxs As Double = ToDouble(CrdSet(ScnLng + 2))
                RetValue.Add(New Autodesk.AutoCAD.Geometry.Point3d(CrdXAxs, CrdYAxs, CrdZAxs))
            Next
        End If
        Return RetValue
    End Function
    ''' <summary>
    ''' Check if a string value is contained in attributes
    ''' </summary>
    ''' <param name="AttCol">Attribute collection from xmlnode</param>
    ''' <param name="FndNam">What is being looked for</param>
    Public Function Contains(AttCol As Xml.XmlAttributeCollection, FndNam As String) As Boolean
        Dim Retval As Boolean = False
        For Each XatAtr As Xml.XmlAttribute In AttCol
            If XatAtr.Name.ToUpper = FndNam.ToUpper Then
                Retval = True
                Exit For
            End If
        Next
        Return Retval
    End Function
    ''' <summary>
    ''' Returns the value of the first attribute whose name matches ignoring case, or DefStr when
    ''' none matches.
    ''' </summary>
    Public Function TryFetch(AttCol As Xml.XmlAttributeCollection, FndNam As String, Optional DefStr As String = "") As String
        Dim Retval As String = DefStr
        For Each XatAtr As Xml.XmlAttribute In AttCol
            If XatAtr.Name.ToUpper = FndNam.ToUpper Then
                Retval = XatAtr.Value
                Exit For
            End If
        Next
        Return Retval
    End Function
End Module
