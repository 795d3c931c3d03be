Imports System.Globalization
Imports System.Windows.Forms
Imports System.Xml
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

''' <summary>
''' Pipe network file tools.
''' </summary>
Friend Module NetCmdUtils

    ''' <summary>
    ''' Reads the pipe networks of a LandXML file and creates each one (ComPipes.NetworkCreate):
    ''' structures from Struct (centre, rim and sump elevations, circular diameter), pipes from Pipe
    ''' (start and end structures, circular diameter, material) running between their structures'
    ''' centres at the inverts the structures give for them.
    ''' </summary>
    Public Sub Import()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim FilNam As String = ""
        Using FilDlg As New OpenFileDialog
            FilDlg.Filter = "LandXml Files (*.xml)|*.xml"
            FilDlg.Title = "Import Pipe Networks"
            ' With no folder stored yet, the empty default lets the dialog choose its own starting
            ' folder.
            FilDlg.InitialDirectory = CStr(GenRegistry.RegGetValue("MapWorks", "PipNetImp", "LstFol", ""))
            If FilDlg.ShowDialog <> DialogResult.OK Then Exit Sub
            FilNam = FilDlg.FileName
        End Using
        ' The folder is stored only after the user confirms a file, so the next import opens where
        ' this one was picked.
        GenRegistry.RegPutValue("MapWorks", "PipNetImp", "LstFol", IO.Path.GetDirectoryName(FilNam))

        Dim XmlDoc As New XmlDocument
        ' A file that is not well-formed XML throws here, before any transaction has started.
        XmlDoc.Load(FilNam)
        Dim NetCnt As Integer = 0
        ' One transaction covers every network. It is committed only after the loop, so an
        ' exception in any network leaves the Using block without a commit.
        Using CurTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' GetElementsByTagName finds PipeNetwork elements at any depth in the document.
            For Each NetNod As XmlNode In XmlDoc.GetElementsByTagName("PipeNetwork")
                ' NetCnt counts only created networks, so if an unnamed network is skipped as
                ' empty, the next unnamed one still gets Network1.
                Dim NetNam As String = AttText(NetNod, "name", "Network" & (NetCnt + 1))
                Dim StrDic As New Dictionary(Of String, NetStructure)
                ' Keys are built as refPipe|structure|flowDir, for example "P1|S1|out", with
                ' flowDir lower-cased.
                Dim InvDic As New Dictionary(Of String, Double)         ' "pipe|in" / "pipe|out" inverts
                For Each StrNod As XmlNode In Children(NetNod, "Structs", "Struct")
                    ' The fallback number comes from the structures accepted so far, so duplicates
                    ' do not advance it.
                    Dim StrObj As New NetStructure(AttText(StrNod, "name", "S" & (StrDic.Count + 1)))
                    StrObj.StrDes = AttText(StrNod, "desc", "")
                    StrObj.RimElv = AttNumber(StrNod, "elevRim")
                    StrObj.SmpElv = AttNumber(StrNod, "elevSump")
                    Dim CenNod As XmlNode = Child(StrNod, "Center")
                    If CenNod IsNot Nothing Then
                        ' Values may be separated by spaces or commas, and empty pieces are
                        ' dropped.
                        Dim CrdVal As String() = CenNod.InnerText.Trim.Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                        ' The first value becomes Y and the second becomes X, so "5000 2000" gives
                        ' X 2000, Y 5000. With fewer than two values, RimLoc keeps its default.
                        If CrdVal.Length >= 2 Then StrObj.RimLoc = New Point2d(ToNum(CrdVal(1)), ToNum(CrdVal(0)))
                    End If
                    Dim CirNod As XmlNode = Child(StrNod, "CircStruct")
                    ' In a single-line If, both statements after Then depend on the condition, so
                    ' TypNam is set only when CircStruct exists.
                    If CirNod IsNot Nothing Then StrObj.StrDia = AttNumber(CirNod, "diameter") : StrObj.TypNam = "Cylinder"
                    ' Both inverts start at the sump elevation and are replaced only by matching
                    ' Invert children.
                    StrObj.InvInn = StrObj.SmpElv : StrObj.InvOut = StrObj.SmpElv
                    For Each InvNod As XmlNode In StrNod.ChildNodes
                        If InvNod.LocalName <> "Invert" Then Continue For
                        Dim InvElv As Double = AttNumber(InvNod, "elev")
                        Dim FlwDir As String = AttText(InvNod, "flowDir", "").ToLower
                        ' Any flowDir other than "in", including a missing one, sets InvOut. When
                        ' several inverts share a direction, the last one wins.
                        If FlwDir = "in" Then StrObj.InvInn = InvElv Else StrObj.InvOut = InvElv
                        ' A missing flowDir leaves a trailing "|" key, which InvertOf uses as its
                        ' second choice.
                        InvDic(AttText(InvNod, "refPipe", "") & "|" & StrObj.StrNam & "|" & FlwDir) = InvElv
                    Next
                    ' If a structure name repeats, the first structure is kept, although the
                    ' duplicate's inverts are already in InvDic.
                    If Not StrDic.ContainsKey(StrObj.StrNam) Then StrDic.Add(StrObj.StrNam, StrObj)
                Next
                Dim PipDic As New Dictionary(Of String, NetPipe)
                For Each PipNod As XmlNode In Children(NetNod, "Pipes", "Pipe")
                    Dim PipObj As New NetPipe(AttText(PipNod, "name", "P" & (PipDic.Count + 1)))
                    PipObj.PipDes = AttText(PipNod, "desc", "")
                    PipObj.BegStr = AttText(PipNod, "refStart", "")
                    PipObj.EndStr = AttText(PipNod, "refEnd", "")
                    Dim CirNod As XmlNode = Child(PipNod, "CircPipe")
                    If CirNod IsNot Nothing Then
                        PipObj.PipSiz = AttNumber(CirNod, "diameter")
                        PipObj.TypNam = "Cylinder"
                        PipObj.PipMat = AttText(CirNod, "material", "")
                        PipObj.PipThk = AttNumber(CirNod, "thickness")
                    End If
                    ' If either end structure is missing, the pipe is reported and left out of
                    ' PipDic.
                    If Not StrDic.ContainsKey(PipObj.BegStr) OrElse Not StrDic.ContainsKey(PipObj.EndStr) Then
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Pipe " & PipObj.PipNam & " Skipped, Structure Missing", True)
                        Continue For
                    End If
                    Dim BegObj As NetStructure = StrDic(PipObj.BegStr), EndObj As NetStructure = StrDic(PipObj.EndStr)
                    ' Pipes run from centre to centre of their end structures.
                    PipObj.BegPnt = BegObj.RimLoc : PipObj.EndPnt = EndObj.RimLoc
                    ' The start uses the invert leaving its structure and the end uses the invert
                    ' entering its structure. Invert refPipe="P1" flowDir="out" elev="100.5" on S1
                    ' gives BegElv 100.5. Without it, S1's InvOut is used.
                    PipObj.BegElv = InvertOf(InvDic, PipObj.PipNam, BegObj.StrNam, "out", BegObj.InvOut)
                    PipObj.EndElv = InvertOf(InvDic, PipObj.PipNam, EndObj.StrNam, "in", EndObj.InvInn)
                    If Not PipDic.ContainsKey(PipObj.PipNam) Then PipDic.Add(PipObj.PipNam, PipObj)
                Next
                ' A network with no structures and no pipes is neither created nor counted.
                If StrDic.Count + PipDic.Count = 0 Then Continue For
                ComPipes.NetworkCreate(NetNam, StrDic, PipDic, ObjectId.Null, ObjectId.Null)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Network " & NetNam & ": " & StrDic.Count & " Structures, " & PipDic.Count & " Pipes", True)
                NetCnt += 1
            Next
            CurTrn.Commit()
        End Using
        If NetCnt = 0 Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Pipe Networks Found !!!", True)
    End Sub

    Private Function InvertOf(ByVal InvDic As Dictionary(Of String, Double), ByVal PipNam As String, ByVal StrNam As String, ByVal FlwDir As String, ByVal DefElv As Double) As Double
        Dim InvElv As Double
        ' An exact direction match comes first, then an invert with no flowDir, then the
        ' structure-wide default.
        If InvDic.TryGetValue(PipNam & "|" & StrNam & "|" & FlwDir, InvElv) Then Return InvElv
        If InvDic.TryGetValue(PipNam & "|" & StrNam & "|", InvElv) Then Return InvElv
        Return DefElv
    End Function

    ''' <summary>
    ''' Matches on LocalName, so namespace prefixes are ignored. Items from every matching group are
    ''' returned in document order.
    ''' </summary>
    Private Function Children(ByVal PrnNod As XmlNode, ByVal GrpNam As String, ByVal ItmNam As String) As List(Of XmlNode)
        Dim RetLst As New List(Of XmlNode)
        For Each GrpNod As XmlNode In PrnNod.ChildNodes
            If GrpNod.LocalName <> GrpNam Then Continue For
            For Each ItmNod As XmlNode In GrpNod.ChildNodes
                If ItmNod.LocalName = ItmNam Then RetLst.Add(ItmNod)
            Next
        Next
        Return RetLst
    End Function

    ''' <summary>
    ''' Returns the first direct child with that local name, or Nothing when there is none.
    ''' </summary>
    Private Function Child(ByVal PrnNod As XmlNode, ByVal ItmNam As String) As XmlNode
        For Each ItmNod As XmlNode In PrnNod.ChildNodes
            If ItmNod.LocalName = ItmNam Then Return ItmNod
        Next
        Return Nothing
    End Function

    Private Function AttText(ByVal XmlNod As XmlNode, ByVal AttNam As String, ByVal DefStr As String) As String
        ' Non-element nodes have no Attributes collection, so they fall back to the default.
        Dim XmlAtt As XmlAttribute = If(XmlNod.Attributes Is Nothing, Nothing, XmlNod.Attributes(AttNam))
        ' A present but empty attribute returns "" rather than the default.
        Return If(XmlAtt Is Nothing, DefStr, XmlAtt.Value)
    End Function

    Private Function AttNumber(ByVal XmlNod As XmlNode, ByVal AttNam As String) As Double
        ' A missing attribute reads as 0.
        Return ToNum(AttText(XmlNod, AttNam, "0"))
    End Function

    Private Function ToNum(ByVal NumStr As String) As Double
        Dim NumVal As Double
        ' The invariant culture reads "12.5" the same on every locale. A failed parse leaves 0, so
        ' "1,234" and "abc" both give 0.
        Double.TryParse(NumStr, NumberStyles.Float, CultureInfo.InvariantCulture, NumVal)
        Return NumVal
    End Function

End Module
