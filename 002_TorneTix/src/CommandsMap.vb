' Turns KML markup into AutoCAD entities and lookup data. Coordinate nodes become lightweight
' polylines or points on a given layer with ByLayer colour, and a polyline can then take LineStyle
' width and colour from a style node, with KML hex colours read in blue-green-red byte order. HTML
' table text is split into one pipe-separated string per row. An XML tree is flattened recursively
' into the shared _XmlDic, with keys built from element and attribute names stripped of prefixes
' and names in _XmlExc skipped. The entities are created but not added to any database, so a
' caller has to append them before they are drawn; RegenOverrule only holds switches in shared
' fields, and RangeColor maps a slope value to a colour by thresholds.
Imports System.Xml

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Imports TorneTix.SupExtensions
Imports DotNetSupp
Imports TorneTix.SupNampsArx

Partial Public Class MapFile

    ' --------------------------------------------------------------------------------
    Public Structure WorldFile
        ''' <summary>
        ''' Being a Structure, a WorldFile is copied on assignment, so changing a field of a copy
        ''' leaves the original unchanged.
        ''' </summary>
        Public HorSiz As Double
        Public VerRot As Double
        Public HorRot As Double
        Public VerSiz As Double
        Public UlcHor As Double
        Public UlcVer As Double
        Public ValRes As Boolean
        Public LlcPnt As Point3d
        Public UlcPnt As Point3d
        Public UrcPnt As Point3d
        Public LrcPnt As Point3d
    End Structure

    ' --------------------------------------------------------------------------------
    Private Function GeiColor(ByVal GeiStr As String) As Long        ' ConvColor
        '
        Dim RgbCol As Long = 0
        '
        If GeiStr.Length = 8 Then
            '
            Dim GeiNum, RedVal, GrnVal, BluVal As Integer
            '
            Dim UppStr As String = GeiStr.ToUpper()
            ' The eight hex digits are read as four pairs, and the pairs at offsets 2, 4 and 6 are
            ' blue, green and red, the reverse of RGB order. Example: "FF0000FF" gives blue 0,
            ' green 0, red 255, which RGB packs as 255 (red + green*256 + blue*65536). Any other
            ' length returns 0, and a non-hex digit makes CInt throw.
            GeiNum = CInt("&H" + UppStr.Substring(0, 2))
            BluVal = CInt("&H" + UppStr.Substring(2, 2))
            GrnVal = CInt("&H" + UppStr.Substring(4, 2))
            RedVal = CInt("&H" + UppStr.Substring(6, 2))
            '
            RgbCol = RGB(RedVal, GrnVal, BluVal)
        End If
        Return RgbCol
        '
    End Function

    ' --------------------------------------------------------------------------------
    Private Function Gei2Color(ByVal GeiStr As String) As Color        ' ConvColor
        '
        Dim RgbCol As Color = Color.FromRgb(0, 0, 0)
        '
        If GeiStr.Length = 8 Then
            '
            Dim GeiNum, RedVal, GrnVal, BluVal As Integer
            '
            Dim UppStr As String = GeiStr.ToUpper()
            ' Same byte order as GeiColor, but it builds an AutoCAD Color, and a string not eight
            ' characters long gives black. Example: "7F00FF00" gives green 255.
            GeiNum = CInt("&H" + UppStr.Substring(0, 2))
            BluVal = CInt("&H" + UppStr.Substring(2, 2))
            GrnVal = CInt("&H" + UppStr.Substring(4, 2))
            RedVal = CInt("&H" + UppStr.Substring(6, 2))
            '
            RgbCol = Color.FromRgb(RedVal, GrnVal, BluVal)
        End If
        '
        Return RgbCol
        '
    End Function

    ' --------------------------------------------------------------------------------
    Private Function KmlPolyline(ByVal SubNod As XmlNode, ByVal LayOid As ObjectId, ByVal OvrElv As Double, _
                                 Optional ByVal StyNam As String = "") As Polyline    ' KmlPolyline
        '
        Dim PlnObj As Polyline = Nothing
        '
        For Each SubEnt As XmlNode In SubNod.ChildNodes
            '
            Dim CooLst As New List(Of Point3d)
            '
            Select Case SubEnt.LocalName

                Case "coordinates"
                    CooLst = SupExtPoint3d.PntParseStr(SubEnt.InnerText.Trim, "X,Y,Z")
                ' Outer and inner boundaries are read alike through their LinearRing. Only the
                ' first child giving two or more points becomes the polyline, so for a polygon
                ' with holes only the first ring met is kept. If no child qualifies, Nothing is
                ' returned.
                Case "outerBoundaryIs", "innerBoundaryIs"
                    Dim CooNod As XmlNode = SubEnt.Item("LinearRing")
                    Dim CooStr As XmlNode = CooNod.Item("coordinates")
                    CooLst = SupExtPoint3d.PntParseStr(CooStr.InnerText.Trim, "X,Y,Z")
                    '
                Case Else

            End Select
            '
            If CooLst.Count > 1 AndAlso PlnObj Is Nothing Then
                '
                PlnObj = New Polyline(CooLst.Count)
                ' Defaults come first so that the layer and colour set below override them.
                PlnObj.SetDatabaseDefaults()
                '
                For PicInt As Integer = 0 To CooLst.Count - 1
                    Dim CooPnt As Point3d = CooLst(PicInt)
                    ' Each vertex keeps only X and Y, with zero bulge and widths. The polyline has
                    ' a single elevation, so the heights of the other vertices are lost.
                    PlnObj.AddVertexAt(PicInt, New Point2d(CooPnt.X, CooPnt.Y), 0, 0, 0)
                Next
                '
                PlnObj.Elevation = IIf(OvrElv > Double.MinValue, OvrElv, CooLst(0).Z)
                ' With Plinegen on, the linetype pattern runs continuously across vertices instead
                ' of restarting at each one.
                PlnObj.Plinegen = True
                PlnObj.LayerId = LayOid
                ' Colour index 256 is ByLayer, so the polyline shows the colour of LayOid until
                ' KmlPolyStyle assigns one.
                PlnObj.ColorIndex = 256
                '
            End If
            '
        Next
        '
        Return PlnObj
        '
    End Function

    ''' <summary>
    ''' Only LineStyle children of the style node are read, and tag names are compared
    ''' case-insensitively, so other style elements are ignored. Width is applied according to the
    ''' unit code in InsUni.
    ''' </summary>
    Private Sub KmlPolyStyle(ByRef PlnObj As Polyline, ByVal StyNod As XmlNode, _
                             ByVal InsUni As Integer) ' KmlPolyStyle
        '
        For Each SubEnt As XmlNode In StyNod.ChildNodes
            '
            Select Case SubEnt.LocalName.ToUpper

                Case "LINESTYLE"
                    '
                    For Each SubLin As XmlNode In SubEnt.ChildNodes

                        Select Case SubLin.LocalName.ToUpper

                            Case "WIDTH"

                                ' Codes 2 and 10 take the KML width as it is, and code 6
                                ' multiplies it by 0.30. The listed codes and any other leave
                                ' ConstantWidth unchanged. Example: width "4" with code 6 gives
                                ' 1.2. Val reads the leading number, so non-numeric text gives 0.
                                Select Case InsUni
                                    Case 2
                                        PlnObj.ConstantWidth = Val(SubLin.InnerText) * 1.00
                                    Case 3, 4, 5, 7, 8, 9
                                    Case 6
                                        PlnObj.ConstantWidth = Val(SubLin.InnerText) * 0.30
                                    Case 10
                                        PlnObj.ConstantWidth = Val(SubLin.InnerText) * 1.00
                                End Select
                                '
                            Case "COLOR"
                                ' This replaces the ByLayer colour set by KmlPolyline. A value not
                                ' eight characters long turns the line black.
                                PlnObj.Color = Gei2Color(SubLin.InnerText)
                                '
                            Case Else

                        End Select
                        '

                    Next
                    '
                Case Else

            End Select
        Next

    End Sub
    '
    ' --------------------------------------------------------------------------------
    Private Function KmlPoint(ByVal SubNod As XmlNode, ByVal LayOid As ObjectId) As DBPoint    ' KmlPoint
        '
        Dim CooStr As Xml.XmlElement = SubNod.Item("coordinates")
        ' The text is split on commas into longitude, latitude and an optional altitude. It is
        ' parsed with the invariant culture, so a decimal point is expected whatever the system
        ' locale. Fewer than two parts makes the indexing throw.
        Dim PntStr = CooStr.InnerText.Trim()
        Dim PntLst As New List(Of String)(PntStr.Split(","c))
        Dim CooEas, CooZed, CooNor As Double
        '
        CooEas = Double.Parse(PntLst(0), System.Globalization.CultureInfo.InvariantCulture)
        CooNor = Double.Parse(PntLst(1), System.Globalization.CultureInfo.InvariantCulture)
        If PntLst.Count > 2 Then CooZed = Double.Parse(PntLst(2), System.Globalization.CultureInfo.InvariantCulture)
        ' The altitude is parsed and used as the Z of the point; without one the point is at Z 0.
        Dim NewPnt As New Point3d(CooEas, CooNor, CooZed)
        '
        Dim PntObj As New DBPoint(NewPnt)
        ' Defaults come first, then the layer and ByLayer colour, matching KmlPolyline.
        PntObj.SetDatabaseDefaults()
        PntObj.LayerId = LayOid
        PntObj.ColorIndex = 256
        '
        Return PntObj
        '
    End Function

    ' --------------------------------------------------------------------------------
    Private Function KmlTable(ByVal PrcStr As String) As List(Of String)
        '
        Dim NewLst As New List(Of String)
        '
        Dim TxtStr As String = ""
        Dim TklStr As String = ""
        Dim TokPos As Integer = 0
        Dim TklPos As Integer = 0
        Dim CelCnt As Integer = 0

        ' Tags are scanned one at a time. Each pass finds the next "<", acts on the tag remembered
        ' from the previous pass, then reads the new tag from "<" to ">" into TklStr. So the text
        ' after a "<td>" is only taken once the following tag is found.
        While TokPos > -1

            TokPos = PrcStr.IndexOf("<", TokPos)

            If TokPos > -1 Then

                ' Only a bare lowercase "<td>" counts, and text ends at the next "<". Example:
                ' "<td>a</td><td>b</td></tr><" gives "a|b". Empty cells add only their
                ' separator.
                If TklStr = "<td>" Then
                    TxtStr &= IIf(CelCnt > 0, "|", "")
                    CelCnt += 1
                    If TokPos > (TklPos + 1) Then TxtStr &= PrcStr.Substring(TklPos + 1, TokPos - TklPos - 1)
                End If
                ' A row is stored only when "</tr>" is met, so cells after the last "</tr>" are
                ' dropped.
                If TklStr = "</tr>" Then
                    NewLst.Add(TxtStr)
                    TxtStr = ""
                    CelCnt = 0
                End If

                TklPos = PrcStr.IndexOf(">", TokPos)
                TklStr = PrcStr.Substring(TokPos, TklPos - TokPos + 1)
                ' Searching resumes at the ">" just found, and TklPos marks where the text of a
                ' following cell would begin.
                TokPos = TklPos

            End If

        End While
        '
        Return NewLst
        '
    End Function

    ' --------------------------------------------------------------------------------
    Public Sub BuildXmlList(ByVal CurNod As XmlNode)        ' Table2String
        '
        If TypeOf CurNod Is XmlElement Then
            '
            If CurNod.Value IsNot Nothing AndAlso Not _XmlExc.Contains(CurNod.Name) Then
                _XmlDic.Add(StripPrefix(CurNod.Name), StripPrefix(CurNod.Value.ToString))
            End If
            '
            If CurNod.Attributes IsNot Nothing Then
                ' Attributes are stored as "element_attribute" with prefixes stripped, and the
                ' first value for a key wins. Example: <Data name="depth"> adds "Data_name" =
                ' "depth".
                For Each AttNod As XmlNode In CurNod.Attributes
                    If Not _XmlExc.Contains(AttNod.Name) Then
                        Dim VadStr As String = StripPrefix(CurNod.Name) & "_" & StripPrefix(AttNod.Name)
                        If Not _XmlDic.ContainsKey(VadStr) Then _XmlDic.Add(VadStr, AttNod.Value.ToString)
                    End If
                Next
            End If
            '
            If CurNod.HasChildNodes Then BuildXmlList(CurNod.FirstChild)
            ' Every node continues the walk, so a text, comment, CDATA or whitespace node does not
            ' end its sibling chain.
            If CurNod.NextSibling IsNot Nothing Then BuildXmlList(CurNod.NextSibling)
            '
        ElseIf TypeOf CurNod Is XmlText Then
            '
            Dim TopStr As String = StripPrefix(CurNod.ParentNode.ParentNode.Name)
            ' Text is keyed by the names of its grandparent and parent elements. Example:
            ' <Placemark><name>Road</name></Placemark> adds "Placemark_name" = "Road". Text under
            ' a LinearRing is skipped, so coordinate lists stay out of the dictionary, and the
            ' first value seen for a key is kept.
            Dim VadStr As String = StripPrefix(CurNod.ParentNode.Name)
            Dim AccStr As String = TopStr & "_" & VadStr
            '
            If Not AccStr.Contains("LinearRing") Then
                If Not _XmlDic.ContainsKey(AccStr) Then _XmlDic.Add(AccStr, CurNod.InnerText)
            End If
            '
        ElseIf TypeOf CurNod Is XmlComment Then
            Dim idbug As Integer = 0
        End If
        ' Non-element nodes move on to their next sibling here, since elements already did so
        ' above. Each sibling adds one recursion level, so a long list of siblings deepens the
        ' call stack.
        If Not TypeOf CurNod Is XmlElement AndAlso CurNod.NextSibling IsNot Nothing Then BuildXmlList(CurNod.NextSibling)
        '
    End Sub
    '
    ' --------------------------------------------------------------------------------
    Private Function StripPrefix(ByVal ChkStr As String) As String
        '
        Dim RetStr As String = ChkStr
        '
        If GenStrings.CharOccurs(RetStr, ":") = 1 Then
            Dim ColPos As Integer = RetStr.IndexOf(":")
            ' A name with exactly one colon loses its prefix: "gx:Track" becomes "Track". Names
            ' with two or more colons are kept whole.
            If ColPos > -1 Then RetStr = RetStr.Substring(ColPos + 1)
        End If
        '
        Return RetStr
        '
    End Function

End Class

' --------------------------------------------------------------------------------
Public Class RegenOverrule : Inherits GraphicsInterface.DrawableOverrule

    ''' <summary>
    ''' Each switch is a Shared field behind an instance property, so a value set through any
    ''' instance is seen by all instances.
    ''' </summary>
    Private Shared PrcAct As Boolean = False
    Public Property PrcActTog() As Boolean
        Get
            Return PrcAct
        End Get
        Set(ByVal value As Boolean)
            PrcAct = value
        End Set
    End Property

    Private Shared PrcArc As Boolean = False
    Public Property PrcArcObj() As Boolean
        Get
            Return PrcArc
        End Get
        Set(ByVal value As Boolean)
            PrcArc = value
        End Set
    End Property

    Private Shared PrcLin As Boolean = False
    Public Property PrcLinObj() As Boolean
        Get
            Return PrcLin
        End Get
        Set(ByVal value As Boolean)
            PrcLin = value
        End Set
    End Property

    Private Shared PrcFac As Boolean = False
    Public Property PrcFacObj() As Boolean
        Get
            Return PrcFac
        End Get
        Set(ByVal value As Boolean)
            PrcFac = value
        End Set
    End Property

    Private Shared PrcFea As Boolean = False
    Public Property PrcFeaObj() As Boolean
        Get
            Return PrcFea
        End Get
        Set(ByVal value As Boolean)
            PrcFea = value
        End Set
    End Property

    Private Shared PrcPln As Boolean = False
    Public Property PrcPlnObj() As Boolean
        Get
            Return PrcPln
        End Get
        Set(ByVal value As Boolean)
            PrcPln = value
        End Set
    End Property

    Private Shared PrcPl3 As Boolean = False
    Public Property PrcPl3Obj() As Boolean
        Get
            Return PrcPl3
        End Get
        Set(ByVal value As Boolean)
            PrcPl3 = value
        End Set
    End Property

    Private Shared RefObj As Boolean = False
    Public Property PrcRefObj() As Boolean
        Get
            Return RefObj
        End Get
        Set(ByVal value As Boolean)
            RefObj = value
        End Set
    End Property

    Private Shared SegCol As Boolean = False
    Public Property DrwSegCol() As Boolean
        Get
            Return SegCol
        End Get
        Set(ByVal value As Boolean)
            SegCol = value
        End Set
    End Property

    Private Shared SegLbl As Boolean = False
    Public Property DrwSegLbl() As Boolean
        Get
            Return SegLbl
        End Get
        Set(ByVal value As Boolean)
            SegLbl = value
        End Set
    End Property

    Private Shared SegArr As Boolean = False
    Public Property DrwSegArr() As Boolean
        Get
            Return SegArr
        End Get
        Set(ByVal value As Boolean)
            SegArr = value
        End Set
    End Property

    Private Shared SegGrd As Boolean = False
    Public Property DrwSegGrd() As Boolean
        Get
            Return SegGrd
        End Get
        Set(ByVal value As Boolean)
            SegGrd = value
        End Set
    End Property

    Private Shared SegDis As Boolean = False
    Public Property DrwSegDis() As Boolean
        Get
            Return SegDis
        End Get
        Set(ByVal value As Boolean)
            SegDis = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the flags, this has no default value: it is Nothing until a dictionary is assigned.
    ''' </summary>
    Private Shared SlpDic As Dictionary(Of Double, System.Drawing.Color)
    Public Property DrwSlpDic() As Dictionary(Of Double, System.Drawing.Color)
        Get
            Return SlpDic
        End Get
        Set(ByVal value As Dictionary(Of Double, System.Drawing.Color))
            SlpDic = value
        End Set
    End Property

    Private Shared VtxLbl As Boolean = False
    Public Property DrwVtxLbl() As Boolean
        Get
            Return VtxLbl
        End Get
        Set(ByVal value As Boolean)
            VtxLbl = value
        End Set
    End Property

    Private Shared VtxTic As Boolean = False
    Public Property DrwVtxTic() As Boolean
        Get
            Return VtxTic
        End Get
        Set(ByVal value As Boolean)
            VtxTic = value
        End Set
    End Property

    Private Shared VtxSta As Boolean = False
    Public Property DrwVtxSta() As Boolean
        Get
            Return VtxSta
        End Get
        Set(ByVal value As Boolean)
            VtxSta = value
        End Set
    End Property

    Private Shared VtxElv As Boolean = False
    Public Property DrwVtxElv() As Boolean
        Get
            Return VtxElv
        End Get
        Set(ByVal value As Boolean)
            VtxElv = value
        End Set
    End Property

    Private Shared VtxLhl As Boolean = False
    Public Property DrwVtxLhl() As Boolean
        Get
            Return VtxLhl
        End Get
        Set(ByVal value As Boolean)
            VtxLhl = value
        End Set
    End Property

    Private Shared VtxOhl As Boolean = False
    Public Property DrwVtxOhl() As Boolean
        Get
            Return VtxOhl
        End Get
        Set(ByVal value As Boolean)
            VtxOhl = value
        End Set
    End Property

    Private Shared MinLen As Double = 0
    Public Property PrmMinLen() As Double
        Get
            Return MinLen
        End Get
        Set(ByVal value As Double)
            MinLen = value
        End Set
    End Property

End Class
'
' --------------------------------------------------------------------------------
Public Class SnapOverrule : Inherits OsnapOverrule

End Class
'
' --------------------------------------------------------------------------------
Module Support

    ''' <summary>
    ''' The dictionary is scanned in its enumeration order, keeping the colour of the last key not
    ''' greater than the absolute slope. Keys therefore need to be added in ascending order for the
    ''' largest threshold reached to win. Example: {0: Green, 5: Yellow, 10: Red} with -7 gives
    ''' Yellow, and a value below every key gives Black.
    ''' </summary>
    Public Function RangeColor(ByVal ChkDIc As Dictionary(Of Double, System.Drawing.Color), _
                               ByVal SlpVal As Double) As System.Drawing.Color     ' GetMedColor
        '
        Dim SlpCol As System.Drawing.Color = System.Drawing.Color.Black
        '
        For Each SlpDeg As KeyValuePair(Of Double, System.Drawing.Color) In ChkDIc
            If Math.Abs(SlpVal) >= SlpDeg.Key Then SlpCol = SlpDeg.Value
        Next
        '
        Return SlpCol
        '
    End Function

End Module
