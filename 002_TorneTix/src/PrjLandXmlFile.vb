' Reprojects a LandXML file from one coordinate system to another and writes the result to a
' second file, driven from a form in which the user picks the two files and the two system codes.
' The code boxes are resolved through the Project module into PrjDatRec records (SrcDet, TarDet),
' whose unit values the Accept handler compares. A ProjectX built from the same two codes
' transforms every coordinate and supplies the scale for lengths. Accept walks alignments,
' CgPoints, parcels, pipe networks, plan features and surfaces in that order, rewriting
' coordinates, scaling lengths and dropping derived attributes such as areas, directions and
' lengths. The chosen codes are kept in the registry under ObjKey, read when the form loads and
' written when it closes.
Imports System.IO
Imports System.Globalization

Imports System.Math
Imports System.Text
Imports System.Xml

Imports DotNetSupp
Imports Projections
Imports TorneTix.Project

Imports AcRx = Autodesk.AutoCAD.Runtime
Imports AcAp = Autodesk.AutoCAD.ApplicationServices
Imports AcEd = Autodesk.AutoCAD.EditorInput
Imports AcDb = Autodesk.AutoCAD.DatabaseServices
Imports AcGe = Autodesk.AutoCAD.Geometry
Imports AcGi = Autodesk.AutoCAD.GraphicsInterface
Imports AcCmEnt = Autodesk.AutoCAD.Colors.EntityColor
Imports AcCmCol = Autodesk.AutoCAD.Colors
Imports AcCf = Autodesk.AutoCAD.Customization

Public Partial Class PrjLandXmlFile

    ''' <summary>
    ''' Starts True and is cleared at the very end of MainForm_Load, so it marks the span in which
    ''' the form is still loading.
    ''' </summary>
    Private IsInit As Boolean = True

    ''' <summary>
    ''' Registry subkey under which the two codes are stored, and also the topic passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "PrjXmlFil"

    ''' <summary>
    ''' Source system details, replaced by SrcCod_Validated only when the code box holds text;
    ''' Accept_Click compares its UniVal with TarDet's to decide whether the Units element is
    ''' rewritten.
    ''' </summary>
    Private SrcDet As New Project.PrjDatRec
    ''' <summary>
    ''' Target system details; besides the unit comparison, its UniVal chooses whether Imperial or
    ''' Metric units are written.
    ''' </summary>
    Private TarDet As New Project.PrjDatRec

    ''' <summary>
    ''' Only the two file names are checked here; the codes go straight to ProjectX. If building it
    ''' or reading the file throws, the culture is restored by the Finally block and the exception
    ''' propagates with the form still open. On success the elapsed time is echoed and the form
    ''' closes.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        If (GenStrings.IsValid(SrcFil.Text)) Then
            If (GenStrings.IsValid(TarFil.Text)) Then

                ' Start time for the elapsed seconds echoed once the output file has been written.
                Dim ts As Date = Now

                EchoString(ActEdt, "DS> Processing LandXML File ... ", False)
                ' Pumps pending messages so the prompt text shows before the long work begins.
                GenSystem.DoEvents()

                ' LandXML numbers use a dot for decimals whatever the machine's culture, so they
                ' are read and written in the invariant culture.
                Dim cul As CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
                Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
                Try
                ' Commit is reached only after doc.Save succeeds; if anything throws, the
                ' transaction is disposed uncommitted, which AutoCAD treats as an abort.
                Using trans As AcDb.Transaction = ActDbs().TransactionManager.StartTransaction()

                    ' ProjectX performs every coordinate change below and is disposed only after
                    ' the output has been saved.
                    Using pX As New ProjectX(SrcCod.Text, TarCod.Text)
                        ' UnitScale multiplies every length, radius, station and elevation
                        ' rewritten below; when it is exactly 1.0 the profile and invert blocks
                        ' are skipped.
                        Dim ups As Double = pX.UnitScale

                        Dim doc As New XmlDocument
                        ' With no resolver, Load does not fetch external DTDs or entities
                        ' referenced by the file.
                        doc.XmlResolver = Nothing
                        doc.Load(SrcFil.Text)
                        ' Normalize merges adjacent text nodes so each coordinate element's
                        ' InnerText is read as a single string.
                        doc.Normalize()

                        ' LandXML elements sit in the root's default namespace, and XPath needs a
                        ' prefix to match them, so "lx" is bound to that URI and used in every
                        ' query below.
                        Dim nsm As New XmlNamespaceManager(doc.NameTable)
                        Dim ns As String = doc.DocumentElement.NamespaceURI
                        nsm.AddNamespace("lx", doc.DocumentElement.NamespaceURI)

                        ' Units is only touched when the two systems' unit values differ; the file
                        ' must then have a Units element, since SelectSingleNode gives Nothing
                        ' otherwise.
                        If Not SrcDet.UniVal.Equals(TarDet.UniVal) Then
                            Dim unt As XmlNode = doc.SelectSingleNode(".//lx:Units", nsm)

                            ' The existing first child, the old unit description, is removed
                            ' before a replacement is built.
                            unt.RemoveChild(unt.FirstChild)

                            ' A target unit value other than 2 or 6 leaves Units with its old
                            ' child removed and nothing added in its place.
                            Select Case TarDet.UniVal
                                Case 2
                                    ' Value 2 is the one TarCod_Validated shows as FOOT, so linear
                                    ' units become feet; the element is created in the document
                                    ' namespace so the "lx" queries still match it.
                                    Dim imp As XmlElement = doc.CreateElement("Imperial", ns)

                                    imp.SetAttribute("linearUnit", "foot")
                                    imp.SetAttribute("areaUnit", "squareFoot")
                                    imp.SetAttribute("volumeUnit", "cubicYard")
                                    imp.SetAttribute("angularUnit", "decimal degrees")
                                    unt.AppendChild(imp)
                                Case 6
                                    ' Value 6 is the one shown as METER, so the metric set of
                                    ' units is written.
                                    Dim met As XmlElement = doc.CreateElement("Metric", ns)

                                    met.SetAttribute("linearUnit", "meter")
                                    met.SetAttribute("areaUnit", "squareMeter")
                                    met.SetAttribute("volumeUnit", "cubicMeter")
                                    met.SetAttribute("angularUnit", "decimal degrees")
                                    unt.AppendChild(met)
                            End Select
                        End If

                        Dim xrt As XmlElement = doc.DocumentElement
                        ' The source coordinate-system description no longer applies once points
                        ' are reprojected, so it is dropped; RemoveChild on the root only succeeds
                        ' when the element is a direct child of it.
                        Dim xcs As XmlNode = doc.SelectSingleNode(".//lx:CoordinateSystem", nsm)
                        If (xcs IsNot Nothing) Then
                            xrt.RemoveChild(xcs)
                        End If

                        ' Found by tag name without the namespace; the first Application element
                        ' must exist and carry each attribute set below, because indexing a
                        ' missing attribute gives Nothing.
                        Dim xap As XmlNode = doc.GetElementsByTagName("Application")(0)
                        xap.Attributes("name").InnerText = My.Application.Info.ProductName
                        xap.Attributes("desc").InnerText = My.Application.Info.Description
                        xap.Attributes("version").InnerText = My.Application.Info.Version.ToString
                        xap.Attributes("manufacturer").InnerText = My.Application.Info.CompanyName
                        xap.Attributes("manufacturerURL").InnerText = "www.alremex.com"
                        ' The time stamp is the last write time of this assembly's DLL in the
                        ' application directory, turned into text under the invariant culture set
                        ' above.
                        xap.Attributes("timeStamp").InnerText = IO.File.GetLastWriteTime(My.Application.Info.DirectoryPath & "\" & My.Application.Info.AssemblyName & ".dll")

                        'Handle Any Alignments
                        Dim alns As XmlNodeList = xrt.SelectNodes(".//lx:Alignments", nsm)

                        ' Each Alignment has its length and starting station scaled, then its
                        ' horizontal geometry reprojected element by element, then its profiles
                        ' scaled when the scale is not 1.
                        For Each aln As XmlNode In alns
                            Dim allS As XmlNodeList = aln.SelectNodes(".//lx:Alignment", nsm)
                            For Each all As XmlNode In allS
                                'Units
                                all.Attributes("length").InnerText = (Double.Parse(all.Attributes("length").InnerText, CultureInfo.InvariantCulture) * ups).ToString(CultureInfo.InvariantCulture)
                                ' staStart is a station along the alignment, so like length it is
                                ' only scaled, never transformed.
                                all.Attributes("staStart").InnerText = (Double.Parse(all.Attributes("staStart").InnerText, CultureInfo.InvariantCulture) * ups).ToString(CultureInfo.InvariantCulture)

                                ' The alignment must contain a CoordGeom; only its direct children
                                ' are visited below.
                                Dim cgm As XmlNode = all.SelectSingleNode(".//lx:CoordGeom", nsm)
                                Dim cgs As XmlNodeList = cgm.ChildNodes

                                For Each cg As XmlNode In cgs
                                    ' Only Line and Curve are rewritten; every other geometry
                                    ' element falls through Case Else unchanged.
                                    Select Case cg.Name
                                        Case "Line"
                                            ' Direction and length are removed rather than
                                            ' recomputed, since projection changes both.
                                            cg.Attributes.RemoveNamedItem("dir")
                                            cg.Attributes.RemoveNamedItem("length")
                                            Dim sta As XmlNode = cg("Start")
                                            ' Start and End each hold two numbers; after
                                            ' transforming, Y is written before X, the same order
                                            ' the breakline code below reads when it takes the
                                            ' first token as Y.
                                            Dim pt1 As AcGe.Point3d = Str2P3D(sta.InnerText, "NEZ")
                                            Dim con As XmlNode = cg("End")
                                            Dim pt2 As AcGe.Point3d = Str2P3D(con.InnerText, "NEZ")
                                            ' The written values come from the same variables
                                            ' passed here, so the code relies on TransformPoint
                                            ' updating the point it is given.
                                            pX.TransformPoint(pt1)
                                            pX.TransformPoint(pt2)
                                            sta.InnerText = String.Format("{0} {1}", pt1.Y, pt1.X)
                                            con.InnerText = String.Format("{0} {1}", pt2.Y, pt2.X)
                                        Case "Curve"
                                            ' Every derived curve attribute is removed so none
                                            ' contradicts the moved points; radius is kept and
                                            ' scaled instead.
                                            cg.Attributes.RemoveNamedItem("chord")
                                            cg.Attributes.RemoveNamedItem("delta")
                                            cg.Attributes.RemoveNamedItem("dirEnd")
                                            cg.Attributes.RemoveNamedItem("dirStart")
                                            cg.Attributes.RemoveNamedItem("external")
                                            cg.Attributes.RemoveNamedItem("length")
                                            cg.Attributes.RemoveNamedItem("midOrd")
                                            cg.Attributes.RemoveNamedItem("tangent")
                                            ' CDbl reads and the Double assigned to Value converts
                                            ' back under the invariant culture set above; with a
                                            ' UnitScale of 2, a radius of 150 becomes 300.
                                            cg.Attributes("radius").Value = CDbl(cg.Attributes("radius").Value) * ups
                                            Dim sta As XmlNode = cg("Start")
                                            Dim pt1 As AcGe.Point3d = Str2P3D(sta.InnerText, "NEZ")
                                            Dim cen As XmlNode = cg("Center")
                                            Dim pt2 As AcGe.Point3d = Str2P3D(cen.InnerText, "NEZ")
                                            Dim con As XmlNode = cg("End")
                                            Dim pt3 As AcGe.Point3d = Str2P3D(con.InnerText, "NEZ")
                                            pX.TransformPoint(pt1)
                                            pX.TransformPoint(pt2)
                                            pX.TransformPoint(pt3)
                                            sta.InnerText = String.Format("{0} {1}", pt1.Y, pt1.X)
                                            cen.InnerText = String.Format("{0} {1}", pt2.Y, pt2.X)
                                            con.InnerText = String.Format("{0} {1}", pt3.Y, pt3.X)
                                            ' A trailing PI point is removed rather than
                                            ' transformed; only the last child is checked.
                                            If (cg.LastChild.Name = "PI") Then
                                                cg.RemoveChild(cg.LastChild)
                                            End If
                                        Case Else
                                    End Select
                                Next

                                'Profile Stuff
                                If Not ups.Equals(1.0) Then
                                    Dim prf As XmlNode = all.SelectSingleNode(".//lx:Profile", nsm)
                                    If (prf IsNot Nothing) Then
                                        For Each xnd As XmlNode In prf.ChildNodes
                                            If (xnd.Name = "ProfSurf") Then
                                                Dim pss As New StringBuilder
                                                ' PntList2D is split on single spaces into
                                                ' alternating station and elevation tokens; "0 10 50
                                                ' 12 100 11" gives six tokens, pts = 3, and the
                                                ' pairs (0,10), (50,12), (100,11), each multiplied
                                                ' by ups.
                                                Dim str As XmlNode = xnd.SelectSingleNode(".//lx:PntList2D", nsm)
                                                Dim arr As New List(Of String)(str.InnerText.Split(New Char() {" "}))
                                                Dim pts As Integer = CInt(arr.Count / 2)

                                                Dim inx As Integer
                                                Dim stn As Double
                                                Dim elv As Double
                                                For inx = 1 To pts
                                                    stn = GenStrings.ToDouble(arr.Item((inx * 2) - 2)) * ups
                                                    elv = GenStrings.ToDouble(arr.Item((inx * 2) - 1)) * ups
                                                    ' A space goes before every pair except the first,
                                                    ' so the rebuilt list has no leading separator.
                                                    If pss.Length > 0 Then pss.Append(" ")
                                                    pss.Append(String.Format("{0} {1}", stn, elv))
                                                Next
                                                str.InnerText = pss.ToString
                                            ElseIf (xnd.Name = "ProfAlign") Then
                                                For Each xpa As XmlNode In xnd.ChildNodes
                                                    Select Case xpa.Name
                                                        ' ParaCurve carries a length attribute plus a
                                                        ' station-elevation pair in its text; only the first
                                                        ' two tokens are written back, so anything after
                                                        ' them is dropped.
                                                        Case "ParaCurve"
                                                            xpa.Attributes("length").Value = CDbl(xpa.Attributes("length").Value) * ups
                                                            Dim arr As New List(Of String)(xpa.InnerText.Split(New Char() {" "}))
                                                            Dim lng As Double = GenStrings.ToDouble(arr.Item(0)) * ups
                                                            Dim elv As Double = GenStrings.ToDouble(arr.Item(1)) * ups
                                                            xpa.InnerText = lng.ToString & " " & elv.ToString
                                                        ' PVI has only the station-elevation pair, handled
                                                        ' as for ParaCurve.
                                                        Case "PVI"
                                                            Dim arr As New List(Of String)(xpa.InnerText.Split(New Char() {" "}))
                                                            Dim lng As Double = GenStrings.ToDouble(arr.Item(0)) * ups
                                                            Dim elv As Double = GenStrings.ToDouble(arr.Item(1)) * ups
                                                            xpa.InnerText = lng.ToString & " " & elv.ToString
                                                    End Select
                                                Next xpa
                                            End If
                                        Next xnd
                                    End If

                                End If

                            Next all

                        Next aln

                        'CgPoint Stuff
                        Dim cpl As XmlNodeList = xrt.SelectNodes(".//lx:CgPoints", nsm)
                        ' Each CgPoint holds a full point and is written back with Z after Y and
                        ' X, unlike the two-number alignment points.
                        For Each cgp As XmlNode In cpl
                            Dim cps As XmlNodeList = cgp.SelectNodes(".//lx:CgPoint", nsm)
                            For Each cps1 As XmlNode In cps
                                Dim pnt As AcGe.Point3d = Str2P3D(cps1.InnerText, "NEZ")
                                pX.TransformPoint(pnt)
                                cps1.InnerText = String.Format("{0} {1} {2}", pnt.Y, pnt.X, pnt.Z)
                            Next cps1
                        Next cgp

                        'Parcels
                        Dim prs As XmlNodeList = xrt.SelectNodes(".//lx:Parcels", nsm)
                        For Each prsL As XmlNode In prs
                            Dim prsS As XmlNodeList = prsL.SelectNodes(".//lx:Parcel", nsm)
                            For Each prs1 As XmlNode In prsS
                                ' Parcel area is removed rather than recomputed; the boundary
                                ' geometry that follows is handled exactly as for alignments.
                                prs1.Attributes.RemoveNamedItem("area")
                                Dim cgm As XmlNode = prs1.SelectSingleNode(".//lx:CoordGeom", nsm)
                                Dim cgs As XmlNodeList = cgm.ChildNodes

                                For Each cg As XmlNode In cgs
                                    Select Case cg.Name
                                        Case "Line"
                                            cg.Attributes.RemoveNamedItem("dir")
                                            cg.Attributes.RemoveNamedItem("length")
                                            Dim sta As XmlNode = cg("Start")
                                            Dim pt1 As AcGe.Point3d = Str2P3D(sta.InnerText, "NEZ")
                                            Dim con As XmlNode = cg("End")
                                            Dim pt2 As AcGe.Point3d = Str2P3D(con.InnerText, "NEZ")
                                            pX.TransformPoint(pt1)
                                            pX.TransformPoint(pt2)
                                            sta.InnerText = String.Format("{0} {1}", pt1.Y, pt1.X)
                                            con.InnerText = String.Format("{0} {1}", pt2.Y, pt2.X)
                                        Case "Curve"
                                            cg.Attributes.RemoveNamedItem("chord")
                                            cg.Attributes.RemoveNamedItem("delta")
                                            cg.Attributes.RemoveNamedItem("dirEnd")
                                            cg.Attributes.RemoveNamedItem("dirStart")
                                            cg.Attributes.RemoveNamedItem("external")
                                            cg.Attributes.RemoveNamedItem("length")
                                            cg.Attributes.RemoveNamedItem("midOrd")
                                            cg.Attributes.RemoveNamedItem("tangent")
                                            cg.Attributes("radius").Value = CDbl(cg.Attributes("radius").Value) * ups
                                            Dim sta As XmlNode = cg("Start")
                                            Dim pt1 As AcGe.Point3d = Str2P3D(sta.InnerText, "NEZ")
                                            Dim cen As XmlNode = cg("Center")
                                            Dim pt2 As AcGe.Point3d = Str2P3D(cen.InnerText, "NEZ")
                                            Dim con As XmlNode = cg("End")
                                            Dim pt3 As AcGe.Point3d = Str2P3D(con.InnerText, "NEZ")
                                            pX.TransformPoint(pt1)
                                            pX.TransformPoint(pt2)
                                            pX.TransformPoint(pt3)
                                            sta.InnerText = String.Format("{0} {1}", pt1.Y, pt1.X)
                                            cen.InnerText = String.Format("{0} {1}", pt2.Y, pt2.X)
                                            con.InnerText = String.Format("{0} {1}", pt3.Y, pt3.X)
                                            If (cg.LastChild.Name = "PI") Then
                                                cg.RemoveChild(cg.LastChild)
                                            End If
                                        Case Else
                                    End Select
                                Next cg

                            Next prs1
                        Next prsL
                        'PipeNetwork
                        Dim pns As XmlNodeList = xrt.SelectNodes(".//lx:PipeNetworks", nsm)
                        For Each pnsL As XmlNode In pns
                            Dim pnsS As XmlNodeList = pnsL.SelectNodes(".//lx:PipeNetwork", nsm)
                            For Each pns1 As XmlNode In pnsS
                                Dim sts As XmlNode = pns1.SelectSingleNode(".//lx:Structs", nsm)
                                Dim pps As XmlNode = pns1.SelectSingleNode(".//lx:Pipes", nsm)
                                ' A network is rewritten only when it has both Structs and Pipes;
                                ' otherwise it is left as it is.
                                If (sts IsNot Nothing) AndAlso (pps IsNot Nothing) Then
                                    ' For each struct, the first Center is reprojected and written
                                    ' as two numbers, so any Z it held is dropped; the first
                                    ' Invert elevation is scaled only when ups is not 1.
                                    For Each sts1 As XmlNode In sts
                                        Dim cps As XmlNodeList = sts1.SelectNodes(".//lx:Center", nsm)
                                        Dim cpn As XmlNode = cps(0)
                                        Dim pnt As AcGe.Point3d = Str2P3D(cpn.InnerText, "NEZ")
                                        pX.TransformPoint(pnt)
                                        cpn.InnerText = String.Format("{0} {1}", pnt.Y, pnt.X)
                                        If Not ups.Equals(1.0) Then
                                            Dim inv As XmlNode = sts1.SelectNodes(".//lx:Invert", nsm)(0)
                                            inv.Attributes("elev").Value = CDbl(inv.Attributes("elev").Value) * ups
                                        End If
                                    Next sts1

                                    ' Pipe length and the first CircPipe's diameter and thickness
                                    ' are scaled on every pass; each pipe is expected to contain a
                                    ' CircPipe with both attributes.
                                    For Each pps1 As XmlNode In pps
                                        pps1.Attributes("length").Value = CDbl(pps1.Attributes("length").Value) * ups
                                        Dim cps As XmlNodeList = pps1.SelectNodes(".//lx:CircPipe", nsm)
                                        Dim cps2 As XmlNode = cps(0)
                                        cps2.Attributes("diameter").Value = CDbl(cps2.Attributes("diameter").Value) * ups
                                        cps2.Attributes("thickness").Value = CDbl(cps2.Attributes("thickness").Value) * ups
                                    Next pps1

                                End If

                            Next pns1
                        Next pnsL

                        'Plan Features
                        Dim pfs As XmlNodeList = xrt.SelectNodes(".//lx:PlanFeatures", nsm)

                        For Each pf As XmlNode In pfs
                            Dim pfs1 As XmlNodeList = pf.SelectNodes(".//lx:PlanFeature", nsm)
                            For Each pf1 As XmlNode In pfs1
                                ' Plan features follow the parcel handling: area removed, then
                                ' Line and Curve elements reprojected.
                                pf1.Attributes.RemoveNamedItem("area")
                                Dim cgm As XmlNode = pf1.SelectSingleNode(".//lx:CoordGeom", nsm)
                                Dim cgs As XmlNodeList = cgm.ChildNodes

                                For Each cg As XmlNode In cgs
                                    Select Case cg.Name
                                        Case "Line"
                                            cg.Attributes.RemoveNamedItem("dir")
                                            cg.Attributes.RemoveNamedItem("length")
                                            Dim sta As XmlNode = cg("Start")
                                            Dim pt1 As AcGe.Point3d = Str2P3D(sta.InnerText, "NEZ")
                                            Dim con As XmlNode = cg("End")
                                            Dim pt2 As AcGe.Point3d = Str2P3D(con.InnerText, "NEZ")
                                            pX.TransformPoint(pt1)
                                            pX.TransformPoint(pt2)
                                            sta.InnerText = String.Format("{0} {1}", pt1.Y, pt1.X)
                                            con.InnerText = String.Format("{0} {1}", pt2.Y, pt2.X)
                                        Case "Curve"
                                            cg.Attributes.RemoveNamedItem("chord")
                                            cg.Attributes.RemoveNamedItem("delta")
                                            cg.Attributes.RemoveNamedItem("dirEnd")
                                            cg.Attributes.RemoveNamedItem("dirStart")
                                            cg.Attributes.RemoveNamedItem("external")
                                            cg.Attributes.RemoveNamedItem("length")
                                            cg.Attributes.RemoveNamedItem("midOrd")
                                            cg.Attributes.RemoveNamedItem("tangent")
                                            cg.Attributes("radius").Value = CDbl(cg.Attributes("radius").Value) * ups
                                            Dim sta As XmlNode = cg("Start")
                                            Dim pt1 As AcGe.Point3d = Str2P3D(sta.InnerText, "NEZ")
                                            Dim cen As XmlNode = cg("Center")
                                            Dim pt2 As AcGe.Point3d = Str2P3D(cen.InnerText, "NEZ")
                                            Dim con As XmlNode = cg("End")
                                            Dim pt3 As AcGe.Point3d = Str2P3D(con.InnerText, "NEZ")
                                            pX.TransformPoint(pt1)
                                            pX.TransformPoint(pt2)
                                            pX.TransformPoint(pt3)
                                            sta.InnerText = String.Format("{0} {1}", pt1.Y, pt1.X)
                                            cen.InnerText = String.Format("{0} {1}", pt2.Y, pt2.X)
                                            con.InnerText = String.Format("{0} {1}", pt3.Y, pt3.X)
                                            If (cg.LastChild.Name = "PI") Then
                                                cg.RemoveChild(cg.LastChild)
                                            End If
                                        Case Else
                                    End Select
                                Next cg

                            Next pf1
                        Next pf

                        'Handle Any Surfaces
                        Dim sures As XmlNodeList = xrt.SelectNodes(".//lx:Surfaces", nsm)
                        For Each sur As XmlNode In sures

                            Dim surS As XmlNodeList = sur.SelectNodes(".//lx:Surface", nsm)
                            For Each sur1 As XmlNode In surS

                                ' Starting at the opposite extremes lets the first transformed
                                ' point set both; if Pnts has no children, these start values are
                                ' what end up in elevMin and elevMax.
                                Dim zmn As Double = Double.MaxValue
                                Dim zmx As Double = Double.MinValue


                                Dim def As XmlNode = sur1.SelectSingleNode(".//lx:Definition", nsm)

                                ' Surface areas are removed rather than recomputed after
                                ' reprojection.
                                def.Attributes.RemoveNamedItem("area2DSurf")
                                def.Attributes.RemoveNamedItem("area3DSurf")

                                Dim pnd As XmlNode = def.SelectSingleNode(".//lx:Pnts", nsm)
                                If (pnd IsNot Nothing) Then
                                    ' Each child of Pnts is one point; its Z after transformation
                                    ' feeds the elevation range.
                                    For Each ptn As XmlNode In pnd
                                        Dim pnt As AcGe.Point3d = Str2P3D(ptn.InnerText, "NEZ")
                                        pX.TransformPoint(pnt)
                                        ptn.InnerText = String.Format("{0} {1} {2}", pnt.Y, pnt.X, pnt.Z)

                                        'Elevations
                                        zmn = Min(zmn, pnt.Z)
                                        zmx = Max(zmx, pnt.Z)

                                    Next ptn
                                    ' elevMin and elevMax must already exist on Definition; they
                                    ' are overwritten, not created.
                                    def.Attributes("elevMin").InnerText = zmn.ToString
                                    def.Attributes("elevMax").InnerText = zmx.ToString
                                End If

                                'BreakLines
                                Dim brk As XmlNode = sur1.SelectSingleNode(".//lx:Breaklines", nsm)
                                If (brk IsNot Nothing) Then

                                    ' Each breakline's PntList3D is rebuilt point by point, then
                                    ' its numeric feature values are scaled.
                                    For Each brk1 As XmlNode In brk

                                        Dim pss As New StringBuilder
                                        Dim pnl As XmlNode = brk1.SelectSingleNode(".//lx:PntList3D", nsm)
                                        Dim arr As New List(Of String)(pnl.InnerText.Split(New Char() {" "}))
                                        ' Tokens come in threes; nine tokens give CInt(10 / 3) =
                                        ' CInt(3.33) = 3 points.
                                        Dim pts As Integer = CInt((arr.Count + 1) / 3)

                                        For i As Integer = 1 To pts
                                            ' Token 0 becomes Y, token 1 X and token 2 Z, so
                                            ' writing Y X Z keeps the order the values had in the
                                            ' file.
                                            Dim pt As New AcGe.Point3d(GenStrings.ToDouble(arr.Item((i * 3) - 2)),
                                                                    GenStrings.ToDouble(arr.Item((i * 3) - 3)),
                                                                    GenStrings.ToDouble(arr.Item((i * 3) - 1)))

                                            pX.TransformPoint(pt)
                                            If pss.Length > 0 Then pss.Append(" ")
                                            pss.Append(String.Format("{0} {1} {2}", pt.Y, pt.X, pt.Z))
                                        Next i
                                        pnl.InnerText = pss.ToString

                                        'ProcessFeature
                                        Dim ftr As XmlNode = brk1.SelectSingleNode(".//lx:Feature", nsm)
                                        If (ftr IsNot Nothing) Then
                                            ' Every numeric "value" attribute on each child of the
                                            ' Feature is scaled; values that are not numeric are
                                            ' left alone.
                                            For Each ftr1 As XmlNode In ftr.ChildNodes
                                                For Each ftr2 As XmlAttribute In ftr1.Attributes
                                                    If (ftr2.Name = "value") AndAlso IsNumeric(ftr2.Value) Then
                                                        ftr2.Value = CDbl(ftr2.Value) * ups
                                                    End If
                                                Next ftr2
                                            Next ftr1
                                        End If

                                    Next brk1
                                End If

                                'Boundary
                                Dim bdy As XmlNode = sur1.SelectSingleNode(".//lx:Boundaries", nsm)
                                ' Boundaries are rebuilt with the same three-token reading as
                                ' breaklines.
                                If (bdy IsNot Nothing) Then
                                    For Each bdy1 As XmlNode In bdy

                                        Dim pss As New StringBuilder
                                        Dim pnl As XmlNode = bdy1.SelectSingleNode(".//lx:PntList3D", nsm)
                                        Dim arr As New List(Of String)(pnl.InnerText.Split(New Char() {" "}))
                                        Dim pts As Integer = CInt((arr.Count + 1) / 3)

                                        For i As Integer = 1 To pts
                                            Dim pt As New AcGe.Point3d(GenStrings.ToDouble(arr.Item((i * 3) - 2)),
                                                                    GenStrings.ToDouble(arr.Item((i * 3) - 3)),
                                                                    GenStrings.ToDouble(arr.Item((i * 3) - 1)))

                                            pX.TransformPoint(pt)
                                            If pss.Length > 0 Then pss.Append(" ")
                                            pss.Append(String.Format("{0} {1} {2}", pt.Y, pt.X, pt.Z))
                                        Next i
                                        pnl.InnerText = pss.ToString

                                    Next bdy1
                                End If

                                'Contours
                                Dim ctr As XmlNode = sur1.SelectSingleNode(".//lx:Contours", nsm)
                                If (ctr IsNot Nothing) Then
                                    For Each ctr1 As XmlNode In ctr

                                        Dim pss As New StringBuilder
                                        Dim pnl As XmlNode = ctr1.SelectSingleNode(".//lx:PntList2D", nsm)
                                        Dim arr As New List(Of String)(pnl.InnerText.Split(New Char() {" "}))

                                        ' The contour's height lives in its elev attribute, which
                                        ' is scaled; the point list carries only plan positions.
                                        ctr1.Attributes("elev").Value = CDbl(ctr1.Attributes("elev").Value) * ups

                                        Dim pts As Integer = CInt(arr.Count / 2)

                                        For i As Integer = 1 To pts
                                            Dim stn As Double = GenStrings.ToDouble(arr.Item((i * 2) - 2))
                                            Dim elv1 As Double = GenStrings.ToDouble(arr.Item((i * 2) - 1))

                                            ' The first token becomes Y and the second X, with Z
                                            ' set to 0, so writing Y then X keeps the input order.
                                            Dim pt As New AcGe.Point3d(elv1, stn, 0)

                                            pX.TransformPoint(pt)
                                            If pss.Length > 0 Then pss.Append(" ")
                                            pss.Append(String.Format("{0} {1}", pt.Y, pt.X))

                                        Next i

                                        pnl.InnerText = pss.ToString

                                    Next ctr1
                                End If

                            Next sur1

                        Next sur

                        ' Writes to the target path, replacing any existing file, before the
                        ' transaction commits.
                        doc.Save(TarFil.Text)
                    End Using
                    trans.Commit()
                End Using
                Finally
                    ' Restores the user's culture whether or not processing succeeded.
                    Threading.Thread.CurrentThread.CurrentCulture = cul
                End Try

                ' Repeats the prompt with the elapsed seconds, formatted to four decimals.
                EchoString(ActEdt, "DS> Processing LandXML File ... " & Now.Subtract(ts).TotalSeconds.ToString("0.0000 Seconds"), True)
                GenSystem.DoEvents()

                Me.Close()

            Else
                ' Reached when the source is named but the target is empty.
                MsgBox("No Target File Designated", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            ' Reached when the source file box is empty; the target is not checked in that case.
            MsgBox("No Source File Designated", MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub
    ''' <summary>
    ''' Closes without writing anything; FormClosing still stores the codes.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only the two code texts are saved, not the file paths, so the systems are what the next
    ''' session remembers.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                                    Handles Me.FormClosing

        GenRegistry.RegPutValue("MapWorks", ObjKey, "SrcCod", SrcCod.Text)

        GenRegistry.RegPutValue("MapWorks", ObjKey, "TarCod", TarCod.Text)

    End Sub

    ''' <summary>
    ''' Escape closes the form from any control because KeyPreview is switched on during loading.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode = Keys.Escape) Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Restores the last codes and runs both validated handlers so the number, units and
    ''' description boxes and SrcDet and TarDet match them before the user acts.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The dark theme is applied only when the editor itself uses one.
        If (DarkTheme(ActEdt)) Then GenForms.SetDark(Me, AppUseBlu)
        If Not System.Diagnostics.Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text

        SrcCod.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "SrcCod", "")
        TarCod.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "TarCod", "")

        SrcCod_Validated(Nothing, Nothing)
        TarCod_Validated(Nothing, Nothing)

        ' Under a debugger, fixed test files and codes replace the restored ones and are validated
        ' the same way.
        If System.Diagnostics.Debugger.IsAttached Then
            SrcFil.Text = "D:\Temp\NH83.xml"
            SrcCod.Text = "NH83"
            SrcCod_Validated(Nothing, Nothing)
            TarFil.Text = "D:\Temp\NH.xml"
            TarCod.Text = "NH"
            TarCod_Validated(Nothing, Nothing)
        End If

        Me.KeyPreview = True

        IsInit = False

        ' Focus goes to Accept so Enter can start processing straight away.
        Accept.Focus()

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

#Region "Source"

    ''' <summary>
    ''' A numeric entry is treated as an EPSG number and turned into an alias before lookup. If the
    ''' lookup fails (ValRes False), the boxes keep their previous text. An empty box clears the
    ''' display but leaves SrcDet as it was, so Accept still compares the last resolved unit value.
    ''' </summary>
    Private Sub SrcCod_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles SrcCod.Validated

        If GenStrings.IsValid(SrcCod.Text) Then

            If IsNumeric(SrcCod.Text) Then
                SrcCod.Text = Project.FindAliasFromEpsg(CInt(SrcCod.Text))
            End If

            SrcDet = Project.SystemDetails(SrcCod.Text)

            With SrcDet

                If .ValRes Then

                    ' Replacing the text with AutCod turns whatever was typed, alias or number,
                    ' into the system's own code.
                    SrcCod.Text = .AutCod
                    SrcNum.Text = CStr(.EpsCod)
                    SrcDes.Text = .DesStr

                    ' Only systems of type "P" get a unit value in the Tag. Unit values other than
                    ' 2 and 6 leave the units text empty.
                    SrcUni.Text = ""
                    If (.SysTyp = "P") Then
                        Select Case .UniVal
                            Case 2
                                SrcUni.Text = "FOOT"
                            Case 6
                                SrcUni.Text = "METER"
                        End Select
                        SrcUni.Tag = .UniVal
                    Else
                        SrcUni.Tag = 0
                    End If

                    ' The units word, recased by ToCase, is appended to the description, then the
                    ' reference after " / ", so an unknown unit value adds nothing.
                    If GenStrings.IsValid(SrcUni.Text) Then
                        SrcDes.Text &= " " & GenStrings.ToCase(SrcUni.Text, 4)
                    End If

                    If GenStrings.IsValid(.SysRef) Then
                        SrcDes.Text &= " / " & .SysRef
                    End If


                End If

            End With

        Else
            SrcNum.Text = ""
            SrcUni.Text = ""
            SrcDes.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' SelectSystem starts from the current code; only a non-empty result replaces it, and
    ''' revalidating refreshes SrcDet and the display boxes.
    ''' </summary>
    Private Sub SrcDia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrcDia.Click

        Dim sel As String = SelectSystem(SrcCod.Text)
        If GenStrings.IsValid(sel) Then
            SrcCod.Text = sel
            SrcCod_Validated(Nothing, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Choosing a source also proposes a target beside it: "site.xml" becomes "site
    ''' (Projected).xml" in the same folder.
    ''' </summary>
    Private Sub SrcSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrcSel.Click

        Using sfd As New OpenFileDialog
            sfd.Filter = "LandXml Files (*.xml)|*.xml"
            sfd.Title = "Specify Output File"
            sfd.InitialDirectory = DwgPath(ActEdt)
            If sfd.ShowDialog = DialogResult.OK Then
                SrcFil.Text = sfd.FileName
                TarFil.Text = Path.GetDirectoryName(sfd.FileName) & "\" & _
                                Path.GetFileNameWithoutExtension(sfd.FileName) & " (Projected).xml"
            End If
        End Using

    End Sub

#End Region


#Region "Target"
    ''' <summary>
    ''' Same steps as SrcCod_Validated, for the target; TarDet.UniVal also decides which unit
    ''' element Accept writes.
    ''' </summary>
    Private Sub TarCod_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TarCod.Validated

        If GenStrings.IsValid(TarCod.Text) Then

            If IsNumeric(TarCod.Text) Then
                TarCod.Text = Project.FindAliasFromEpsg(CInt(TarCod.Text))
            End If

            TarDet = Project.SystemDetails(TarCod.Text)

            With TarDet

                If .ValRes Then

                    TarCod.Text = .AutCod
                    TarNum.Text = CStr(.EpsCod)
                    TarDes.Text = .DesStr

                    TarUni.Text = ""
                    If (.SysTyp = "P") Then
                        Select Case .UniVal
                            Case 2
                                TarUni.Text = "FOOT"
                            Case 6
                                TarUni.Text = "METER"
                        End Select
                        TarUni.Tag = .UniVal
                    Else
                        TarUni.Tag = 0
                    End If

                    If GenStrings.IsValid(TarUni.Text) Then
                        TarDes.Text &= " " & GenStrings.ToCase(TarUni.Text, 4)
                    End If

                    If GenStrings.IsValid(.SysRef) Then
                        TarDes.Text &= " / " & .SysRef
                    End If


                End If

            End With

        Else
            TarNum.Text = ""
            TarUni.Text = ""
            TarDes.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Same as SrcDia_Click, but refreshes TarDet and the target boxes.
    ''' </summary>
    Private Sub TarDia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarDia.Click

        Dim sel As String = SelectSystem(TarCod.Text)
        If GenStrings.IsValid(sel) Then
            TarCod.Text = sel
            TarCod_Validated(Nothing, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' A SaveFileDialog, so the user may name a file that does not exist yet; the choice replaces
    ''' the target proposed by SrcSel_Click.
    ''' </summary>
    Private Sub TarSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarSel.Click

        Using sfd As New SaveFileDialog
            sfd.Filter = "LandXml Files (*.xml)|*.xml"
            sfd.Title = "Specify Output File"
            sfd.InitialDirectory = DwgPath(ActEdt)
            If sfd.ShowDialog = DialogResult.OK Then
                TarFil.Text = sfd.FileName
            End If
        End Using

    End Sub
#End Region


End Class
