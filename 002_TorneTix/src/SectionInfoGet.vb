Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Partial Module ComSections

    ''' <summary>
    ''' Reads a section line's tag (DSMW_SECSRC, as SetSectionInfo writes it: version, alignment
    ''' handle, series name, then the station text where one is stored). With GetGeo the line itself
    ''' is measured as well: its ends, its lowest and highest elevation, where it crosses the
    ''' alignment (CenPnt), the station there when the tag holds none, and the plan offsets of its
    ''' ends from that point (left of the alignment negative).
    ''' </summary>
    Public Function GetSectionInfo(ByVal PrcEnt As Entity, ByVal GetGeo As Boolean) As SectionInfo

        Dim SctInf As New SectionInfo
        SctInf.SerNam = ""
        Dim StaFnd As Boolean = False
        Using XtdBuf As ResultBuffer = PrcEnt.GetXDataForApplication("DSMW_SECSRC")
            If XtdBuf IsNot Nothing Then
                Dim XtdInf As Array = XtdBuf.AsArray
                If XtdInf.Length > 2 Then SctInf.AliOid = SupExtObjectId.ObjMix2Oid(CType(XtdInf(2), TypedValue).Value)
                If XtdInf.Length > 3 Then SctInf.SerNam = CStr(CType(XtdInf(3), TypedValue).Value)
                If XtdInf.Length > 4 Then
                    SctInf.StaVal = GenStrings.ToDouble(CType(XtdInf(4), TypedValue).Value.ToString.Replace("+", ""))
                    StaFnd = True
                End If
            End If
        End Using

        If GetGeo AndAlso TypeOf PrcEnt Is Curve Then

            Dim SecCrv As Curve = CType(PrcEnt, Curve)
            SctInf.BegPnt = SecCrv.StartPoint
            SctInf.EndPnt = SecCrv.EndPoint
            Dim SecPts As New List(Of Point3d)
            If TypeOf PrcEnt Is Polyline3d Then
                For Each VtxOid As ObjectId In CType(PrcEnt, Polyline3d)
                    Dim PlyVtx As PolylineVertex3d = CType(VtxOid.GetObject(OpenMode.ForRead), PolylineVertex3d)
                    SecPts.Add(PlyVtx.Position)
                Next
            ElseIf TypeOf PrcEnt Is Polyline Then
                Dim SecPol As Polyline = CType(PrcEnt, Polyline)
                For VtxIdx As Integer = 0 To SecPol.NumberOfVertices - 1
                    SecPts.Add(SecPol.GetPoint3dAt(VtxIdx))
                Next
            Else
                SecPts.Add(SctInf.BegPnt) : SecPts.Add(SctInf.EndPnt)
            End If
            SctInf.MinElv = Double.MaxValue : SctInf.MaxElv = Double.MinValue
            For Each SecPnt As Point3d In SecPts
                SctInf.MinElv = Math.Min(SctInf.MinElv, SecPnt.Z)
                SctInf.MaxElv = Math.Max(SctInf.MaxElv, SecPnt.Z)
            Next

            If Not SctInf.AliOid.IsNull AndAlso SctInf.AliOid.IsValid AndAlso Not SctInf.AliOid.IsErased Then
                Dim AliCrv As Curve = TryCast(SctInf.AliOid.GetObject(OpenMode.ForRead), Curve)
                If AliCrv IsNot Nothing Then
                    ' The crossing is where the plan gap between the straight section and the
                    ' alignment vanishes; golden section search along the section.
                    Dim LowPar As Double = 0.0, HigPar As Double = 1.0
                    Const GldRat As Double = 0.6180339887498949
                    For SchItr As Integer = 1 To 80
                        Dim FstPar As Double = HigPar - GldRat * (HigPar - LowPar)
                        Dim SecPar As Double = LowPar + GldRat * (HigPar - LowPar)
                        If PlanGap(AliCrv, SctInf.BegPnt, SctInf.EndPnt, FstPar) < PlanGap(AliCrv, SctInf.BegPnt, SctInf.EndPnt, SecPar) Then
                            HigPar = SecPar
                        Else
                            LowPar = FstPar
                        End If
                    Next
                    Dim CrsPnt As Point3d = PointAlong(SctInf.BegPnt, SctInf.EndPnt, (LowPar + HigPar) / 2.0)
                    Dim AliPnt As Point3d = AliCrv.GetClosestPointTo(New Point3d(CrsPnt.X, CrsPnt.Y, AliCrv.StartPoint.Z), False)
                    SctInf.CenPnt = New Point3d(AliPnt.X, AliPnt.Y, CrsPnt.Z)
                    If Not StaFnd Then
                        SctInf.StaVal = Alignments.GetInfo(SctInf.AliOid).BegSta + AliCrv.GetDistAtPoint(AliPnt)
                    End If
                    Dim AliDir As Vector3d = AliCrv.GetFirstDerivative(AliPnt)
                    SctInf.BegOfs = SideOffset(SctInf.CenPnt, AliDir, SctInf.BegPnt)
                    SctInf.EndOfs = SideOffset(SctInf.CenPnt, AliDir, SctInf.EndPnt)
                End If
            End If

        End If

        Return SctInf

    End Function

    ' Plan distance from the point at PrmVal along BegPnt-EndPnt to the alignment.
    Private Function PlanGap(ByVal AliCrv As Curve, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal PrmVal As Double) As Double
        Dim TstPnt As Point3d = PointAlong(BegPnt, EndPnt, PrmVal)
        TstPnt = New Point3d(TstPnt.X, TstPnt.Y, AliCrv.StartPoint.Z)
        Dim AliPnt As Point3d = AliCrv.GetClosestPointTo(TstPnt, False)
        Return Math.Sqrt((AliPnt.X - TstPnt.X) ^ 2 + (AliPnt.Y - TstPnt.Y) ^ 2)
    End Function

    Private Function PointAlong(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal PrmVal As Double) As Point3d
        Return New Point3d(BegPnt.X + (EndPnt.X - BegPnt.X) * PrmVal, BegPnt.Y + (EndPnt.Y - BegPnt.Y) * PrmVal,
                           BegPnt.Z + (EndPnt.Z - BegPnt.Z) * PrmVal)
    End Function

    ' Plan distance of OfsPnt from CenPnt, negative left of the direction AliDir.
    Private Function SideOffset(ByVal CenPnt As Point3d, ByVal AliDir As Vector3d, ByVal OfsPnt As Point3d) As Double
        Dim Dx As Double = OfsPnt.X - CenPnt.X, Dy As Double = OfsPnt.Y - CenPnt.Y
        Dim DisVal As Double = Math.Sqrt(Dx * Dx + Dy * Dy)
        Return If(AliDir.X * Dy - AliDir.Y * Dx > 0, -DisVal, DisVal)
    End Function

End Module
