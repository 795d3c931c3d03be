' Host stand-in: Autodesk.AutoCAD.DatabaseServices curves - Curve and the line, arc, circle, ellipse, spline,
' polyline (lightweight, 2d, 3d) and ray entities, with their geometry worked out for real.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>One straight or circular piece of a curve, with the curve's parameters it spans.</summary>
    Friend NotInheritable Class Seg
        Friend IsArc As Boolean
        Friend P0, P1 As Point3d
        Friend C As Point3d
        Friend R As Double
        Friend Nrm, Ax, Ay As Vector3d
        Friend A0, Sw As Double
        Friend T0, T1 As Double

        Friend Shared Function Line(p0 As Point3d, p1 As Point3d, t0 As Double, t1 As Double) As Seg
            Return New Seg With {.P0 = p0, .P1 = p1, .T0 = t0, .T1 = t1}
        End Function

        ''' <summary>An arc about a normal: angles from the normal's arbitrary X axis, sweep signed (CCW positive).</summary>
        Friend Shared Function Arc(center As Point3d, radius As Double, normal As Vector3d, startAngle As Double, sweep As Double, t0 As Double, t1 As Double) As Seg
            Dim S As New Seg With {.IsArc = True, .C = center, .R = radius, .Nrm = normal.GetNormal(), .A0 = startAngle, .Sw = sweep, .T0 = t0, .T1 = t1}
            S.Ax = Geo.OcsXAxis(S.Nrm)
            S.Ay = S.Nrm.CrossProduct(S.Ax)
            S.P0 = S.At(0)
            S.P1 = S.At(1)
            Return S
        End Function

        ''' <summary>The piece between two points with a bulge (tan of a quarter of the included angle).</summary>
        Friend Shared Function FromBulge(p0 As Point3d, p1 As Point3d, bulge As Double, normal As Vector3d, t0 As Double, t1 As Double) As Seg
            Dim D As Vector3d = p1 - p0
            If Math.Abs(bulge) < 0.000000000001 OrElse D.Length < 0.000000000001 Then Return Line(p0, p1, t0, t1)
            Dim N As Vector3d = normal.GetNormal()
            Dim Cl As Double = D.Length
            Dim Left As Vector3d = N.CrossProduct(D / Cl)
            Dim H As Double = Cl / 2 * (1 - bulge * bulge) / (2 * bulge)
            Dim Mid As Point3d = p0 + D / 2
            Dim Cen As Point3d = Mid + Left * H
            Dim Rad As Double = Cl * (1 + bulge * bulge) / (4 * Math.Abs(bulge))
            Dim S As Seg = Arc(Cen, Rad, N, 0, 4 * Math.Atan(bulge), t0, t1)
            S.A0 = S.AngleOf(p0)
            S.P0 = p0
            S.P1 = p1
            Return S
        End Function

        Friend ReadOnly Property Len As Double
            Get
                Return If(IsArc, R * Math.Abs(Sw), P0.DistanceTo(P1))
            End Get
        End Property

        Friend ReadOnly Property Bulge As Double
            Get
                Return If(IsArc, Math.Tan(Sw / 4), 0)
            End Get
        End Property

        Friend Function AngleOf(p As Point3d) As Double
            Dim V As Vector3d = p - C
            Return Math.Atan2(V.DotProduct(Ay), V.DotProduct(Ax))
        End Function

        Friend Function At(f As Double) As Point3d
            If Not IsArc Then Return P0 + (P1 - P0) * f
            Dim A As Double = A0 + Sw * f
            Return C + Ax * (R * Math.Cos(A)) + Ay * (R * Math.Sin(A))
        End Function

        ''' <summary>dP/df.</summary>
        Friend Function D1(f As Double) As Vector3d
            If Not IsArc Then Return P1 - P0
            Dim A As Double = A0 + Sw * f
            Return (Ax * (-R * Math.Sin(A)) + Ay * (R * Math.Cos(A))) * Sw
        End Function

        Friend Function D2(f As Double) As Vector3d
            If Not IsArc Then Return New Vector3d(0, 0, 0)
            Dim A As Double = A0 + Sw * f
            Return (Ax * (-R * Math.Cos(A)) + Ay * (-R * Math.Sin(A))) * (Sw * Sw)
        End Function

        Friend Function Param(f As Double) As Double
            Return T0 + (T1 - T0) * f
        End Function

        ''' <summary>The fraction along the piece of the point nearest to p (beyond the ends when extend).</summary>
        Friend Function ClosestFrac(p As Point3d, extend As Boolean) As Double
            If Not IsArc Then
                Dim D As Vector3d = P1 - P0
                Dim L2 As Double = D.LengthSqrd
                If L2 = 0 Then Return 0
                Dim F As Double = (p - P0).DotProduct(D) / L2
                If Not extend Then F = Math.Max(0, Math.Min(1, F))
                Return F
            End If
            Dim V As Vector3d = p - C
            Dim X As Double = V.DotProduct(Ax), Y As Double = V.DotProduct(Ay)
            If Math.Abs(X) < 1.0E-300 AndAlso Math.Abs(Y) < 1.0E-300 Then Return 0
            Dim A As Double = Math.Atan2(Y, X)
            Dim Delta As Double = (A - A0) * Math.Sign(Sw)
            Delta = Delta - Math.Floor(Delta / (2 * Math.PI)) * 2 * Math.PI
            Dim Fr As Double = Delta / Math.Abs(Sw)
            If Fr <= 1 + 0.000000000001 Then Return Math.Min(Fr, 1)
            If extend Then Return Fr
            ' outside the sweep: the nearer end
            Return If(p.DistanceTo(P0) <= p.DistanceTo(P1), 0, 1)
        End Function

        Friend Function Reversed() As Seg
            If Not IsArc Then Return Line(P1, P0, T0, T1)
            Dim S As Seg = Arc(C, R, Nrm, A0 + Sw, -Sw, T0, T1)
            S.P0 = P1
            S.P1 = P0
            Return S
        End Function

        Friend Function Transformed(m As Matrix3d) As Seg
            If Not IsArc Then Return Line(P0.TransformBy(m), P1.TransformBy(m), T0, T1)
            Dim NewC As Point3d = C.TransformBy(m)
            Dim Q0 As Point3d = P0.TransformBy(m)
            Dim Q1 As Point3d = P1.TransformBy(m)
            Dim Qm As Point3d = At(0.5).TransformBy(m)
            Dim N As Vector3d = Nrm.TransformBy(m)
            Dim Mirrored As Boolean = (Ax.TransformBy(m)).CrossProduct(Ay.TransformBy(m)).DotProduct(N) < 0
            Dim S As Seg = Arc(NewC, NewC.DistanceTo(Qm), N.GetNormal(), 0, If(Mirrored, -Sw, Sw), T0, T1)
            S.A0 = S.AngleOf(Q0)
            S.P0 = Q0
            S.P1 = Q1
            Return S
        End Function

        ''' <summary>Points of the piece for extents and drawing: ends and, for arcs, enough between.</summary>
        Friend Function Samples() As IEnumerable(Of Point3d)
            If Not IsArc Then Return {P0, P1}
            Dim N As Integer = Math.Max(8, CInt(Math.Ceiling(Math.Abs(Sw) / (Math.PI / 90))))
            Dim L As New List(Of Point3d)
            For I As Integer = 0 To N
                L.Add(At(I / N))
            Next
            ' the arc's extreme points along the world axes
            For Each Axis As Vector3d In {Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis}
                Dim A As Double = Math.Atan2(Axis.DotProduct(Ay), Axis.DotProduct(Ax))
                For Each Cand As Double In {A, A + Math.PI}
                    Dim Pt As Point3d = C + Ax * (R * Math.Cos(Cand)) + Ay * (R * Math.Sin(Cand))
                    Dim F As Double = ClosestFrac(Pt, False)
                    If At(F).DistanceTo(Pt) < R * 0.000000001 + 0.000000000001 Then L.Add(Pt)
                Next
            Next
            Return L
        End Function
    End Class

    ''' <summary>Geometry helpers the entities share.</summary>
    Friend Module Geo
        ''' <summary>The X axis of an object coordinate system (the arbitrary axis rule).</summary>
        Friend Function OcsXAxis(normal As Vector3d) As Vector3d
            Dim N As Vector3d = normal.GetNormal()
            Dim Ax As Vector3d
            If Math.Abs(N.X) < 1 / 64 AndAlso Math.Abs(N.Y) < 1 / 64 Then
                Ax = Vector3d.YAxis.CrossProduct(N)
            Else
                Ax = Vector3d.ZAxis.CrossProduct(N)
            End If
            Return Ax.GetNormal()
        End Function

        Friend Function OcsToWcs(normal As Vector3d) As Matrix3d
            Dim N As Vector3d = normal.GetNormal()
            Dim Ax As Vector3d = OcsXAxis(N)
            Return Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis, Point3d.Origin, Ax, N.CrossProduct(Ax), N)
        End Function

        Friend Function IsZ(normal As Vector3d) As Boolean
            Return Math.Abs(normal.X) < 0.000000000001 AndAlso Math.Abs(normal.Y) < 0.000000000001 AndAlso normal.Z > 0
        End Function

        Friend Function NormalizeAngle(a As Double) As Double
            Dim R As Double = a Mod (2 * Math.PI)
            If R < 0 Then R += 2 * Math.PI
            Return R
        End Function

        Friend Function ExtentsOf(points As IEnumerable(Of Point3d)) As Extents3d
            Dim E As New Extents3d()
            For Each P As Point3d In points
                E.AddPoint(P)
            Next
            Return E
        End Function

        ''' <summary>Where two pieces cross, looked at in the XY plane and kept where the heights agree
        ''' (or, with project, wherever they cross in plan).</summary>
        Friend Sub Intersect(a As Seg, b As Seg, extA As Boolean, extB As Boolean, project As Boolean, into As List(Of Point3d))
            Dim Hits As New List(Of Double())
            If Not a.IsArc AndAlso Not b.IsArc Then
                Dim Ux As Double = a.P1.X - a.P0.X, Uy As Double = a.P1.Y - a.P0.Y
                Dim Vx As Double = b.P1.X - b.P0.X, Vy As Double = b.P1.Y - b.P0.Y
                Dim Den As Double = Ux * Vy - Uy * Vx
                If Math.Abs(Den) < 1.0E-20 Then Return
                Dim Wx As Double = b.P0.X - a.P0.X, Wy As Double = b.P0.Y - a.P0.Y
                Hits.Add({(Wx * Vy - Wy * Vx) / Den, (Wx * Uy - Wy * Ux) / Den})
            ElseIf a.IsArc AndAlso b.IsArc Then
                Dim Dx As Double = b.C.X - a.C.X, Dy As Double = b.C.Y - a.C.Y
                Dim D As Double = Math.Sqrt(Dx * Dx + Dy * Dy)
                If D < 1.0E-12 OrElse D > a.R + b.R + 1.0E-9 OrElse D < Math.Abs(a.R - b.R) - 1.0E-9 Then Return
                Dim L As Double = (a.R * a.R - b.R * b.R + D * D) / (2 * D)
                Dim H As Double = Math.Sqrt(Math.Max(0, a.R * a.R - L * L))
                Dim Mx As Double = a.C.X + Dx * L / D, My As Double = a.C.Y + Dy * L / D
                For Each Sg As Integer In If(H < 1.0E-12, {1}, {1, -1})
                    Dim P As New Point3d(Mx - Sg * H * Dy / D, My + Sg * H * Dx / D, a.C.Z)
                    Hits.Add({a.ClosestFrac(P, True), b.ClosestFrac(P, True)})
                Next
            Else
                Dim Ln As Seg = If(a.IsArc, b, a)
                Dim Ar As Seg = If(a.IsArc, a, b)
                Dim Ux As Double = Ln.P1.X - Ln.P0.X, Uy As Double = Ln.P1.Y - Ln.P0.Y
                Dim Fx As Double = Ln.P0.X - Ar.C.X, Fy As Double = Ln.P0.Y - Ar.C.Y
                Dim Qa As Double = Ux * Ux + Uy * Uy
                If Qa < 1.0E-24 Then Return
                Dim Qb As Double = 2 * (Fx * Ux + Fy * Uy)
                Dim Qc As Double = Fx * Fx + Fy * Fy - Ar.R * Ar.R
                Dim Disc As Double = Qb * Qb - 4 * Qa * Qc
                If Disc < -1.0E-9 * Qa * Ar.R * Ar.R Then Return
                Disc = Math.Sqrt(Math.Max(0, Disc))
                For Each T As Double In If(Disc = 0, {-Qb / (2 * Qa)}, {(-Qb - Disc) / (2 * Qa), (-Qb + Disc) / (2 * Qa)})
                    Dim P As New Point3d(Ln.P0.X + Ux * T, Ln.P0.Y + Uy * T, Ar.C.Z)
                    Dim Fa As Double = Ar.ClosestFrac(P, True)
                    If a.IsArc Then Hits.Add({Fa, T}) Else Hits.Add({T, Fa})
                Next
            End If
            Const Eps As Double = 0.000000001
            For Each H As Double() In Hits
                If Not extA AndAlso (H(0) < -Eps OrElse H(0) > 1 + Eps) Then Continue For
                If Not extB AndAlso (H(1) < -Eps OrElse H(1) > 1 + Eps) Then Continue For
                Dim Pa As Point3d = a.At(H(0))
                If Not project Then
                    Dim Pb As Point3d = b.At(H(1))
                    If Math.Abs(Pa.Z - Pb.Z) > 0.000001 * Math.Max(1, Math.Abs(Pa.Z)) Then Continue For
                End If
                If Not into.Any(Function(q) q.DistanceTo(Pa) < 0.0000000001) Then into.Add(Pa)
            Next
        End Sub
    End Module

    Public Enum Intersect
        OnBothOperands = 0
        ExtendThis = 1
        ExtendArgument = 2
        ExtendBoth = 3
    End Enum

    ''' <summary>A curve: points, distances and parameters along it. The stand-in works them out from the
    ''' curve's pieces (lines and arcs; ellipses and splines as fine chords).</summary>
    Public MustInherit Class Curve
        Inherits Entity

        ''' <summary>The pieces of the curve in order, with the parameters they span.</summary>
        Friend MustOverride Function Segs() As List(Of Seg)

        Friend Overrides Function EdgeSegs() As List(Of Seg)
            Return Segs()
        End Function

        Protected Shared Function Bad() As Autodesk.AutoCAD.Runtime.Exception
            Return New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput)
        End Function

        Public Overridable ReadOnly Property StartParam As Double
            Get
                Dim S As List(Of Seg) = Segs()
                Return If(S.Count = 0, 0, S(0).T0)
            End Get
        End Property
        Public Overridable ReadOnly Property EndParam As Double
            Get
                Dim S As List(Of Seg) = Segs()
                Return If(S.Count = 0, 0, S(S.Count - 1).T1)
            End Get
        End Property
        Public Overridable Property StartPoint As Point3d
            Get
                Dim S As List(Of Seg) = Segs()
                If S.Count = 0 Then Throw Bad()
                Return S(0).P0
            End Get
            Set(value As Point3d)
                Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotApplicable)
            End Set
        End Property
        Public Overridable Property EndPoint As Point3d
            Get
                Dim S As List(Of Seg) = Segs()
                If S.Count = 0 Then Throw Bad()
                Return S(S.Count - 1).P1
            End Get
            Set(value As Point3d)
                Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotApplicable)
            End Set
        End Property
        Public Overridable ReadOnly Property Closed As Boolean
            Get
                Dim S As List(Of Seg) = Segs()
                Return S.Count > 0 AndAlso S(0).P0.IsEqualTo(S(S.Count - 1).P1) AndAlso TotalLength(S) > 0
            End Get
        End Property

        Friend Shared Function TotalLength(s As List(Of Seg)) As Double
            Dim L As Double = 0
            For Each X As Seg In s
                L += X.Len
            Next
            Return L
        End Function

        ''' <summary>The area enclosed (the curve taken as closed), measured in the curve's plane.</summary>
        Public Overridable ReadOnly Property Area As Double
            Get
                Return Math.Abs(SignedArea(Segs()))
            End Get
        End Property

        ''' <summary>Signed area (CCW positive) of the loop the pieces make, closed by a chord if open, in their plane.</summary>
        Friend Shared Function SignedArea(s As List(Of Seg)) As Double
            If s.Count = 0 Then Return 0
            Dim N As Vector3d = PlaneNormal(s)
            Dim Ax As Vector3d = OcsXAxis(N), Ay As Vector3d = N.CrossProduct(OcsXAxis(N))
            Dim O As Point3d = s(0).P0
            Dim A As Double = 0
            For Each X As Seg In s
                Dim P As Vector3d = X.P0 - O, Q As Vector3d = X.P1 - O
                A += (P.DotProduct(Ax) * Q.DotProduct(Ay) - Q.DotProduct(Ax) * P.DotProduct(Ay)) / 2
                If X.IsArc Then
                    ' the circular segment between the chord and the arc
                    Dim Seg As Double = X.R * X.R / 2 * (Math.Abs(X.Sw) - Math.Sin(Math.Abs(X.Sw)))
                    Dim Dir As Double = Math.Sign(X.Sw) * Math.Sign(X.Nrm.DotProduct(N))
                    A += Dir * Seg
                End If
            Next
            Dim Last As Vector3d = s(s.Count - 1).P1 - O
            Return A
        End Function

        ''' <summary>The normal of the plane the pieces lie in (Z when they are in plan or on a line).</summary>
        Friend Shared Function PlaneNormal(s As List(Of Seg)) As Vector3d
            For Each X As Seg In s
                If X.IsArc Then Return X.Nrm
            Next
            Dim Pts As New List(Of Point3d)
            For Each X As Seg In s
                Pts.Add(X.P0)
            Next
            If s.Count > 0 Then Pts.Add(s(s.Count - 1).P1)
            ' Newell's method
            Dim Nx As Double = 0, Ny As Double = 0, Nz As Double = 0
            For I As Integer = 0 To Pts.Count - 1
                Dim A As Point3d = Pts(I), B As Point3d = Pts((I + 1) Mod Pts.Count)
                Nx += (A.Y - B.Y) * (A.Z + B.Z)
                Ny += (A.Z - B.Z) * (A.X + B.X)
                Nz += (A.X - B.X) * (A.Y + B.Y)
            Next
            Dim V As New Vector3d(Nx, Ny, Nz)
            If V.Length < 1.0E-20 Then Return Vector3d.ZAxis
            V = V.GetNormal()
            If V.Z < 0 OrElse (V.Z = 0 AndAlso (V.Y < 0 OrElse (V.Y = 0 AndAlso V.X < 0))) Then V = -V
            Return V
        End Function

        ' ---- parameters, points, distances ----

        Private Function SegOfParam(param As Double, ByRef frac As Double) As Seg
            Dim S As List(Of Seg) = Segs()
            If S.Count = 0 Then Throw Bad()
            Dim Tol As Double = 0.000000001 * Math.Max(1, Math.Abs(param))
            If param < S(0).T0 - Tol OrElse param > S(S.Count - 1).T1 + Tol Then Throw Bad()
            For Each X As Seg In S
                If param <= X.T1 + Tol OrElse X Is S(S.Count - 1) Then
                    frac = If(X.T1 = X.T0, 0, (param - X.T0) / (X.T1 - X.T0))
                    frac = Math.Max(0, Math.Min(1, frac))
                    Return X
                End If
            Next
            Throw Bad()
        End Function

        Public Overridable Function GetPointAtParameter(value As Double) As Point3d
            Dim F As Double
            Dim X As Seg = SegOfParam(value, F)
            Return X.At(F)
        End Function

        Public Overridable Function GetDistanceAtParameter(value As Double) As Double
            Dim F As Double
            Dim X As Seg = SegOfParam(value, F)
            Dim D As Double = 0
            For Each Y As Seg In Segs()
                If Y.T1 > X.T0 OrElse (Y.T0 = X.T0 AndAlso Y.T1 = X.T1) Then Exit For
                D += Y.Len
            Next
            Return D + X.Len * F
        End Function

        Public Overridable Function GetParameterAtDistance(dist As Double) As Double
            Dim S As List(Of Seg) = Segs()
            Dim Total As Double = TotalLength(S)
            If S.Count = 0 OrElse dist < -0.000000001 * Math.Max(1, Total) OrElse dist > Total + 0.000000001 * Math.Max(1, Total) Then Throw Bad()
            Dim D As Double = Math.Max(0, dist)
            For Each X As Seg In S
                If D <= X.Len OrElse X Is S(S.Count - 1) Then
                    Return X.Param(If(X.Len = 0, 0, Math.Min(1, D / X.Len)))
                End If
                D -= X.Len
            Next
            Throw Bad()
        End Function

        Public Function GetPointAtDist(value As Double) As Point3d
            Return GetPointAtParameter(GetParameterAtDistance(value))
        End Function

        ''' <summary>Nearest piece and fraction to a point.</summary>
        Friend Function Nearest(pt As Point3d, extend As Boolean, ByRef frac As Double) As Seg
            Dim S As List(Of Seg) = Segs()
            If S.Count = 0 Then Throw Bad()
            Dim Best As Seg = Nothing
            Dim BestD As Double = Double.MaxValue
            For I As Integer = 0 To S.Count - 1
                Dim X As Seg = S(I)
                Dim F As Double = X.ClosestFrac(pt, extend)
                If extend AndAlso Not X.IsArc Then
                    ' only the first and last pieces reach beyond the curve
                    If I > 0 AndAlso F < 0 Then F = 0
                    If I < S.Count - 1 AndAlso F > 1 Then F = 1
                End If
                Dim D As Double = X.At(F).DistanceTo(pt)
                If D < BestD - 0.000000000001 Then
                    BestD = D
                    Best = X
                    frac = F
                End If
            Next
            Return Best
        End Function

        Private Function OnCurve(pt As Point3d, ByRef frac As Double) As Seg
            Dim X As Seg = Nearest(pt, False, frac)
            Dim Tol As Double = 0.000001 * Math.Max(1, Math.Max(Math.Abs(pt.X), Math.Max(Math.Abs(pt.Y), Math.Abs(pt.Z)))) * 0.01 + 0.0000001
            If X.At(frac).DistanceTo(pt) > Math.Max(Tol, Tolerance.Global.EqualPoint) Then Throw Bad()
            Return X
        End Function

        Public Overridable Function GetParameterAtPoint(point As Point3d) As Double
            Dim F As Double
            Dim X As Seg = OnCurve(point, F)
            Return X.Param(F)
        End Function

        Public Function GetDistAtPoint(point As Point3d) As Double
            Dim F As Double
            Dim X As Seg = OnCurve(point, F)
            Dim D As Double = 0
            For Each Y As Seg In Segs()
                If Y.T1 > X.T0 OrElse (Y.T0 = X.T0 AndAlso Y.T1 = X.T1) Then Exit For
                D += Y.Len
            Next
            Return D + X.Len * F
        End Function

        Public Function GetClosestPointTo(givenPoint As Point3d, extend As Boolean) As Point3d
            Dim F As Double
            Return Nearest(givenPoint, extend, F).At(F)
        End Function

        ''' <summary>The point of the curve nearest to the given one as seen along a direction.</summary>
        Public Function GetClosestPointTo(givenPoint As Point3d, direction As Vector3d, extend As Boolean) As Point3d
            Dim Dn As Vector3d = direction.GetNormal()
            Dim Flat As Func(Of Point3d, Point3d) = Function(p) p - Dn * (p - Point3d.Origin).DotProduct(Dn)
            Dim G As Point3d = Flat(givenPoint)
            Dim S As List(Of Seg) = Segs()
            Dim Best As Point3d = S(0).P0
            Dim BestD As Double = Double.MaxValue
            For I As Integer = 0 To S.Count - 1
                Dim X As Seg = S(I)
                Dim Candidates As New List(Of Double)
                If Not X.IsArc OrElse Math.Abs(Math.Abs(X.Nrm.DotProduct(Dn)) - 1) < 0.000000001 Then
                    Dim Fx As Seg = If(X.IsArc, Seg.Arc(Flat(X.C), X.R, X.Nrm, X.A0, X.Sw, 0, 1), Seg.Line(Flat(X.P0), Flat(X.P1), 0, 1))
                    Dim F As Double = Fx.ClosestFrac(G, extend AndAlso (X.IsArc OrElse (I = 0 OrElse I = S.Count - 1)))
                    If extend AndAlso Not X.IsArc Then
                        If I > 0 AndAlso F < 0 Then F = 0
                        If I < S.Count - 1 AndAlso F > 1 Then F = 1
                    End If
                    Candidates.Add(F)
                Else
                    ' Only lines, and arcs seen square to their plane, are solved exactly here.
                    ' Any other arc is tried at 361 evenly spaced fractions and the best sample is
                    ' kept, so the result can miss the true nearest point that AutoCAD finds.
                    For K As Integer = 0 To 360
                        Candidates.Add(K / 360)
                    Next
                End If
                For Each F As Double In Candidates
                    Dim P As Point3d = X.At(F)
                    Dim D As Double = Flat(P).DistanceTo(G)
                    If D < BestD Then
                        BestD = D
                        Best = P
                    End If
                Next
            Next
            Return Best
        End Function

        Public Function GetFirstDerivative(value As Double) As Vector3d
            Dim F As Double
            Dim X As Seg = SegOfParam(value, F)
            Dim Span As Double = X.T1 - X.T0
            Return If(Span = 0, X.D1(F), X.D1(F) / Span)
        End Function

        Public Function GetFirstDerivative(point As Point3d) As Vector3d
            Return GetFirstDerivative(GetParameterAtPoint(point))
        End Function

        Public Function GetSecondDerivative(value As Double) As Vector3d
            Dim F As Double
            Dim X As Seg = SegOfParam(value, F)
            Dim Span As Double = X.T1 - X.T0
            Return If(Span = 0, X.D2(F), X.D2(F) / (Span * Span))
        End Function

        Public Function GetSecondDerivative(point As Point3d) As Vector3d
            Return GetSecondDerivative(GetParameterAtPoint(point))
        End Function

        ' ---- new curves ----

        ''' <summary>Curves at a distance: positive to the right of the direction of travel (outward for arcs).</summary>
        Public Overridable Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotApplicable)
        End Function

        ''' <summary>The curve cut at the given parameters, in order.</summary>

        Public Overridable Function GetSplitCurves(points As Point3dCollection) As DBObjectCollection
            Dim Ps As New List(Of Double)
            For Each P As Point3d In points
                Ps.Add(GetParameterAtPoint(GetClosestPointTo(P, False)))
            Next
            Return SplitAt(Ps)
        End Function

        Private Function SplitAt(params As List(Of Double)) As DBObjectCollection
            Dim Cuts As List(Of Double) = params.Distinct().OrderBy(Function(p) p).ToList()
            Dim Lo As Double = StartParam, Hi As Double = EndParam
            Dim Bounds As New List(Of Double) From {Lo}
            For Each P As Double In Cuts
                If P > Lo + 0.000000001 AndAlso P < Hi - 0.000000001 Then Bounds.Add(P)
            Next
            Bounds.Add(Hi)
            Dim Col As New DBObjectCollection()
            If Closed AndAlso Bounds.Count > 2 Then
                ' a closed curve starts its pieces at the first cut and wraps round
                For I As Integer = 1 To Bounds.Count - 2
                    Dim Nx As Double = If(I = Bounds.Count - 2, Bounds(1) + (Hi - Lo), Bounds(I + 1))
                    Col.Add(Piece(Bounds(I), Nx))
                Next
                Return Col
            End If
            For I As Integer = 0 To Bounds.Count - 2
                Col.Add(Piece(Bounds(I), Bounds(I + 1)))
            Next
            Return Col
        End Function

        ''' <summary>The part of the curve between two parameters (from may exceed the end for closed curves).</summary>
        Friend Overridable Function Piece(fromParam As Double, toParam As Double) As Curve
            Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotApplicable)
        End Function

        ''' <summary>The pieces between two parameters, wrapping round a closed curve.</summary>
        Friend Function SegsBetween(fromParam As Double, toParam As Double) As List(Of Seg)
            Dim S As List(Of Seg) = Segs()
            Dim Period As Double = EndParam - StartParam
            Dim Out As New List(Of Seg)
            Dim Lo As Double = fromParam, Hi As Double = toParam
            Dim Shift As Double = 0
            Do
                For Each X As Seg In S
                    Dim A As Double = Math.Max(X.T0 + Shift, Lo), B As Double = Math.Min(X.T1 + Shift, Hi)
                    If B - A <= 0.000000000001 Then Continue For
                    Dim Fa As Double = (A - X.T0 - Shift) / (X.T1 - X.T0), Fb As Double = (B - X.T0 - Shift) / (X.T1 - X.T0)
                    If X.IsArc Then
                        Dim Y As Seg = Seg.Arc(X.C, X.R, X.Nrm, X.A0 + X.Sw * Fa, X.Sw * (Fb - Fa), A, B)
                        Y.A0 = X.A0 + X.Sw * Fa
                        Out.Add(Y)
                    Else
                        Out.Add(Seg.Line(X.At(Fa), X.At(Fb), A, B))
                    End If
                Next
                Shift += Period
            Loop While Hi > S(S.Count - 1).T1 + Shift - Period + 0.000000000001 AndAlso Period > 0 AndAlso Shift < 3 * Period
            Return Out
        End Function

        Public Overridable Sub ReverseCurve()
            Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotApplicable)
        End Sub

        Public Overridable Sub Extend(newParameter As Double)
            Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotApplicable)
        End Sub

        Public Overridable Sub Extend(extendStart As Boolean, toPoint As Point3d)
            Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotApplicable)
        End Sub

        ''' <summary>The curve dropped square onto a plane, as a 3d polyline (arcs as fine chords).</summary>
        Public Function GetOrthoProjectedCurve(planeToProjectOn As Plane) As Curve
            ' Every curve comes back as a simple 3d polyline, with each arc as 32 chords. AutoCAD
            ' returns a curve of the fitting kind instead, such as a line for a line or an ellipse
            ' for a tilted circle.
            Dim N As Vector3d = planeToProjectOn.Normal.GetNormal()
            Dim O As Point3d = planeToProjectOn.PointOnPlane
            Dim Drop As Func(Of Point3d, Point3d) = Function(q) q - N * (q - O).DotProduct(N)
            Dim Pts As New Point3dCollection()
            For Each X As Seg In Segs()
                If Pts.Count = 0 Then Pts.Add(Drop(X.P0))
                If X.IsArc Then
                    For K As Integer = 1 To 32
                        Pts.Add(Drop(X.At(K / 32)))
                    Next
                Else
                    Pts.Add(Drop(X.P1))
                End If
            Next
            Dim P As New Polyline3d(Poly3dType.SimplePoly, Pts, False)
            P.CopyEntityProperties(Me)
            Return P
        End Function

        Friend Overrides Function ExtentsOrEmpty() As Extents3d
            Dim E As New Extents3d()
            For Each X As Seg In Segs()
                For Each P As Point3d In X.Samples()
                    E.AddPoint(P)
                Next
            Next
            Return E
        End Function
    End Class

    ' ------------------------------------------------------------------------------------------------

    Public Class Line
        Inherits Curve
        Private _start As Point3d
        Private _end As Point3d
        Private _normal As Vector3d = Vector3d.ZAxis
        Public Sub New()
        End Sub
        Public Sub New(pointer1 As Point3d, pointer2 As Point3d)
            _start = pointer1
            _end = pointer2
        End Sub
        Public Overrides Property StartPoint As Point3d
            Get
                Return _start
            End Get
            Set(value As Point3d)
                Touch()
                _start = value
            End Set
        End Property
        Public Overrides Property EndPoint As Point3d
            Get
                Return _end
            End Get
            Set(value As Point3d)
                Touch()
                _end = value
            End Set
        End Property
        Public Property Normal As Vector3d
            Get
                Return _normal
            End Get
            Set(value As Vector3d)
                _normal = value.GetNormal()
            End Set
        End Property
        Public Property Thickness As Double
        Public ReadOnly Property Length As Double
            Get
                Return _start.DistanceTo(_end)
            End Get
        End Property
        Public ReadOnly Property Delta As Vector3d
            Get
                Return _end - _start
            End Get
        End Property
        ''' <summary>Angle of the line in plan, from the X axis.</summary>
        Public ReadOnly Property Angle As Double
            Get
                Return NormalizeAngle(Math.Atan2(_end.Y - _start.Y, _end.X - _start.X))
            End Get
        End Property
        Friend Overrides Function Segs() As List(Of Seg)
            Return New List(Of Seg) From {Seg.Line(_start, _end, 0, Length)}
        End Function
        Public Overrides ReadOnly Property Closed As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property Area As Double
            Get
                Return 0
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            _start = _start.TransformBy(transform)
            _end = _end.TransformBy(transform)
            _normal = _normal.TransformBy(transform).GetNormal()
        End Sub
        Public Overrides Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            Dim D As Vector3d = (_end - _start).GetNormal()
            Dim Right As Vector3d = D.CrossProduct(_normal).GetNormal() * offsetDist
            Dim L As New Line(_start + Right, _end + Right)
            L.CopyEntityProperties(Me)
            Return New DBObjectCollection() From {L}
        End Function
        Friend Overrides Function Piece(fromParam As Double, toParam As Double) As Curve
            Dim L As New Line(GetPointAtParameter(fromParam), GetPointAtParameter(toParam))
            L.CopyEntityProperties(Me)
            Return L
        End Function
        Public Overrides Sub ReverseCurve()
            Touch()
            Dim T As Point3d = _start
            _start = _end
            _end = T
        End Sub
        Public Overrides Sub Extend(newParameter As Double)
            Touch()
            Dim D As Vector3d = (_end - _start).GetNormal()
            If newParameter < 0 Then _start = _start + D * newParameter Else _end = _start + D * newParameter
        End Sub
        Public Overrides Sub Extend(extendStart As Boolean, toPoint As Point3d)
            Touch()
            If extendStart Then _start = toPoint Else _end = toPoint
        End Sub
    End Class

    Public Class Ray
        Inherits Curve
        Public Property BasePoint As Point3d
        Public Property UnitDir As Vector3d = Vector3d.XAxis
        Public Property SecondPoint As Point3d
            Get
                Return BasePoint + UnitDir
            End Get
            Set(value As Point3d)
                UnitDir = (value - BasePoint).GetNormal()
            End Set
        End Property
        Friend Overrides Function Segs() As List(Of Seg)
            ' The ray is held as one straight piece 1e20 long, so every parameter, distance,
            ' closest point and crossing stops at that far end, whereas a ray in AutoCAD runs on
            ' without end.
            Return New List(Of Seg) From {Seg.Line(BasePoint, BasePoint + UnitDir * 1.0E+20, 0, 1.0E+20)}
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            BasePoint = BasePoint.TransformBy(transform)
            UnitDir = UnitDir.TransformBy(transform).GetNormal()
        End Sub
        Friend Overrides Function ExtentsOrEmpty() As Extents3d
            Return New Extents3d()
        End Function
    End Class

    Public Class Circle
        Inherits Curve
        Private _center As Point3d
        Private _normal As Vector3d = Vector3d.ZAxis
        Private _radius As Double
        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double)
            _center = center
            _normal = normal.GetNormal()
            _radius = radius
        End Sub
        Public Property Center As Point3d
            Get
                Return _center
            End Get
            Set(value As Point3d)
                Touch()
                _center = value
            End Set
        End Property
        Public Property Normal As Vector3d
            Get
                Return _normal
            End Get
            Set(value As Vector3d)
                Touch()
                _normal = value.GetNormal()
            End Set
        End Property
        Public Property Radius As Double
            Get
                Return _radius
            End Get
            Set(value As Double)
                If value <= 0 Then Throw Bad()
                Touch()
                _radius = value
            End Set
        End Property
        Public Property Diameter As Double
            Get
                Return _radius * 2
            End Get
            Set(value As Double)
                Radius = value / 2
            End Set
        End Property
        Public Property Circumference As Double
            Get
                Return 2 * Math.PI * _radius
            End Get
            Set(value As Double)
                Radius = value / (2 * Math.PI)
            End Set
        End Property
        Public Property Thickness As Double
        Friend Overrides Function Segs() As List(Of Seg)
            Return New List(Of Seg) From {Seg.Arc(_center, _radius, _normal, 0, 2 * Math.PI, 0, 2 * Math.PI)}
        End Function
        Public Overrides ReadOnly Property Closed As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property Area As Double
            Get
                Return Math.PI * _radius * _radius
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            Dim Edge As Point3d = (_center + OcsXAxis(_normal) * _radius).TransformBy(transform)
            _center = _center.TransformBy(transform)
            _normal = _normal.TransformBy(transform).GetNormal()
            _radius = _center.DistanceTo(Edge)
        End Sub
        Public Overrides Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            If _radius + offsetDist <= 0 Then Throw Bad()
            Dim C As New Circle(_center, _normal, _radius + offsetDist)
            C.CopyEntityProperties(Me)
            Return New DBObjectCollection() From {C}
        End Function
        Friend Overrides Function Piece(fromParam As Double, toParam As Double) As Curve
            Dim A As New Arc(_center, _normal, _radius, fromParam, toParam)
            A.CopyEntityProperties(Me)
            Return A
        End Function
    End Class

    Public Class Arc
        Inherits Curve
        Private _center As Point3d
        Private _normal As Vector3d = Vector3d.ZAxis
        Private _radius As Double
        Private _start As Double
        Private _end As Double
        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, radius As Double, startAngle As Double, endAngle As Double)
            Me.New(center, Vector3d.ZAxis, radius, startAngle, endAngle)
        End Sub
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double, startAngle As Double, endAngle As Double)
            _center = center
            _normal = normal.GetNormal()
            _radius = radius
            _start = NormalizeAngle(startAngle)
            _end = NormalizeAngle(endAngle)
        End Sub
        Public Property Center As Point3d
            Get
                Return _center
            End Get
            Set(value As Point3d)
                Touch()
                _center = value
            End Set
        End Property
        Public Property Normal As Vector3d
            Get
                Return _normal
            End Get
            Set(value As Vector3d)
                Touch()
                _normal = value.GetNormal()
            End Set
        End Property
        Public Property Radius As Double
            Get
                Return _radius
            End Get
            Set(value As Double)
                If value <= 0 Then Throw Bad()
                Touch()
                _radius = value
            End Set
        End Property
        ''' <summary>Start angle in the arc's plane, from its X axis (0 to 2 pi).</summary>
        Public Property StartAngle As Double
            Get
                Return _start
            End Get
            Set(value As Double)
                Touch()
                _start = NormalizeAngle(value)
            End Set
        End Property
        Public Property EndAngle As Double
            Get
                Return _end
            End Get
            Set(value As Double)
                Touch()
                _end = NormalizeAngle(value)
            End Set
        End Property
        Public ReadOnly Property TotalAngle As Double
            Get
                Dim S As Double = _end - _start
                If S <= 0 Then S += 2 * Math.PI
                Return S
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return _radius * TotalAngle
            End Get
        End Property
        Public Property Thickness As Double
        Friend Overrides Function Segs() As List(Of Seg)
            Return New List(Of Seg) From {Seg.Arc(_center, _radius, _normal, _start, TotalAngle, _start, _start + TotalAngle)}
        End Function
        Public Overrides ReadOnly Property Closed As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property Area As Double
            Get
                Dim T As Double = TotalAngle
                Return _radius * _radius / 2 * (T - Math.Sin(T))
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            Dim S As Seg = Segs()(0).Transformed(transform)
            _center = S.C
            _normal = S.Nrm
            _radius = S.R
            If S.Sw >= 0 Then
                _start = NormalizeAngle(S.A0)
                _end = NormalizeAngle(S.A0 + S.Sw)
            Else
                _start = NormalizeAngle(S.A0 + S.Sw)
                _end = NormalizeAngle(S.A0)
            End If
        End Sub
        Public Overrides Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            If _radius + offsetDist <= 0 Then Throw Bad()
            Dim A As New Arc(_center, _normal, _radius + offsetDist, _start, _end)
            A.CopyEntityProperties(Me)
            Return New DBObjectCollection() From {A}
        End Function
        Friend Overrides Function Piece(fromParam As Double, toParam As Double) As Curve
            Dim A As New Arc(_center, _normal, _radius, fromParam, toParam)
            A.CopyEntityProperties(Me)
            Return A
        End Function
        Public Overrides Sub Extend(newParameter As Double)
            Touch()
            If newParameter < StartParam Then _start = NormalizeAngle(newParameter) Else _end = NormalizeAngle(newParameter)
        End Sub
        Public Overrides Sub Extend(extendStart As Boolean, toPoint As Point3d)
            Touch()
            Dim A As Double = NormalizeAngle(Segs()(0).AngleOf(toPoint))
            If extendStart Then _start = A Else _end = A
        End Sub
    End Class

    Public Class Ellipse
        Inherits Curve
        Private _center As Point3d
        Private _normal As Vector3d = Vector3d.ZAxis
        Private _major As Vector3d = Vector3d.XAxis
        Private _ratio As Double = 1
        Private _startParam As Double
        Private _endParam As Double = 2 * Math.PI
        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, unitNormal As Vector3d, majorAxis As Vector3d, radiusRatio As Double, startAngle As Double, endAngle As Double)
            _center = center
            _normal = unitNormal.GetNormal()
            _major = majorAxis
            ' No range check is made on the ratio, here or in the RadiusRatio setter; AutoCAD
            ' rejects a ratio outside 0 to 1.
            _ratio = radiusRatio
            _startParam = ParamOfAngle(startAngle)
            _endParam = ParamOfAngle(endAngle)
            If _endParam <= _startParam Then _endParam += 2 * Math.PI
        End Sub
        Private Function ParamOfAngle(a As Double) As Double
            If Math.Abs(a - 2 * Math.PI) < 0.000000000001 Then Return 2 * Math.PI
            Return Math.Atan2(Math.Sin(a) / _ratio, Math.Cos(a)) + If(Math.Sin(a) < 0, 2 * Math.PI, 0)
        End Function
        Public Property Center As Point3d
            Get
                Return _center
            End Get
            Set(value As Point3d)
                Touch()
                _center = value
            End Set
        End Property
        Public ReadOnly Property Normal As Vector3d
            Get
                Return _normal
            End Get
        End Property
        Public ReadOnly Property MajorAxis As Vector3d
            Get
                Return _major
            End Get
        End Property
        Public ReadOnly Property MinorAxis As Vector3d
            Get
                Return _normal.CrossProduct(_major) * _ratio
            End Get
        End Property
        Public ReadOnly Property MajorRadius As Double
            Get
                Return _major.Length
            End Get
        End Property
        Public ReadOnly Property MinorRadius As Double
            Get
                Return _major.Length * _ratio
            End Get
        End Property
        Public Property RadiusRatio As Double
            Get
                Return _ratio
            End Get
            Set(value As Double)
                Touch()
                _ratio = value
            End Set
        End Property
        Public Property StartAngle As Double
            Get
                Return Math.Atan2(_ratio * Math.Sin(_startParam), Math.Cos(_startParam))
            End Get
            Set(value As Double)
                Touch()
                _startParam = ParamOfAngle(value)
            End Set
        End Property
        Public Property EndAngle As Double
            Get
                Return Math.Atan2(_ratio * Math.Sin(_endParam), Math.Cos(_endParam))
            End Get
            Set(value As Double)
                Touch()
                _endParam = ParamOfAngle(value)
                If _endParam <= _startParam Then _endParam += 2 * Math.PI
            End Set
        End Property
        Private Function PointAt(t As Double) As Point3d
            Return _center + _major * Math.Cos(t) + MinorAxis * Math.Sin(t)
        End Function
        ''' <summary>
        ''' The ellipse is held as 256 chords, with parameters evenly spaced from start to end.
        ''' Lengths, distances, closest points, areas of open ellipses and derivatives from the base
        ''' class therefore come from the chords, slightly off AutoCAD's exact ellipse. Only
        ''' GetPointAtParameter below, and Area when closed, use the true ellipse.
        ''' </summary>
        Friend Overrides Function Segs() As List(Of Seg)
            Const N As Integer = 256
            Dim L As New List(Of Seg)
            Dim Span As Double = _endParam - _startParam
            For I As Integer = 0 To N - 1
                Dim A As Double = _startParam + Span * I / N, B As Double = _startParam + Span * (I + 1) / N
                L.Add(Seg.Line(PointAt(A), PointAt(B), A, B))
            Next
            Return L
        End Function
        Public Overrides Function GetPointAtParameter(value As Double) As Point3d
            If value < _startParam - 0.000000001 OrElse value > _endParam + 0.000000001 Then Throw Bad()
            Return PointAt(value)
        End Function
        Public Overrides ReadOnly Property Closed As Boolean
            Get
                Return Math.Abs(_endParam - _startParam - 2 * Math.PI) < 0.000000001
            End Get
        End Property
        Public Overrides ReadOnly Property Area As Double
            Get
                If Closed Then Return Math.PI * MajorRadius * MinorRadius
                Return MyBase.Area
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            Dim Maj As Point3d = (_center + _major).TransformBy(transform)
            Dim Mn As Point3d = (_center + MinorAxis).TransformBy(transform)
            _center = _center.TransformBy(transform)
            _major = Maj - _center
            _normal = _normal.TransformBy(transform).GetNormal()
            _ratio = (Mn - _center).Length / _major.Length
        End Sub
        Public Overrides Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            Dim Pts As New Point3dCollection()
            For Each X As Seg In Segs()
                Dim T As Vector3d = X.D1(0).GetNormal()
                Pts.Add(X.P0 + T.CrossProduct(_normal) * offsetDist)
            Next
            Dim S As New Spline(Pts, 4, 0)
            S.CopyEntityProperties(Me)
            Return New DBObjectCollection() From {S}
        End Function
    End Class

    ''' <summary>A spline through fit points (a smooth curve through them) or on control points (B-spline).</summary>
    Public Class Spline
        Inherits Curve
        Private _fit As New List(Of Point3d)
        Private _ctl As New List(Of Point3d)
        Private _weights As New List(Of Double)
        Private _knots As New List(Of Double)
        Private _degree As Integer = 3
        Private _closed As Boolean
        Public Sub New()
        End Sub
        Public Sub New(fitPoints As Point3dCollection, order As Integer, fitTolerance As Double)
            For Each P As Point3d In fitPoints
                _fit.Add(P)
            Next
            _degree = Math.Max(1, order - 1)
            _closed = _fit.Count > 2 AndAlso _fit(0).IsEqualTo(_fit(_fit.Count - 1))
        End Sub
        Public Sub New(fitPoints As Point3dCollection, startTangent As Vector3d, endTangent As Vector3d, order As Integer, fitTolerance As Double)
            ' The start and end tangents are dropped here, and the fit tolerance in both
            ' constructors is ignored, so the curve is the same as without them. AutoCAD uses the
            ' tangents to shape the ends and the tolerance to let the curve pass near the fit
            ' points rather than through them.
            Me.New(fitPoints, order, fitTolerance)
        End Sub
        Public ReadOnly Property Degree As Integer
            Get
                Return _degree
            End Get
        End Property
        Public ReadOnly Property HasFitData As Boolean
            Get
                Return _fit.Count > 0
            End Get
        End Property
        Public ReadOnly Property IsRational As Boolean
            Get
                Return _weights.Any(Function(w) w <> 1)
            End Get
        End Property
        Public ReadOnly Property NumFitPoints As Integer
            Get
                Return _fit.Count
            End Get
        End Property
        Public ReadOnly Property NumControlPoints As Integer
            Get
                Return If(_ctl.Count > 0, _ctl.Count, _fit.Count + 2)
            End Get
        End Property
        Public Function GetFitPointAt(index As Integer) As Point3d
            Return _fit(index)
        End Function
        Public Sub SetFitPointAt(index As Integer, point As Point3d)
            Touch()
            _fit(index) = point
        End Sub
        Public Function GetControlPointAt(index As Integer) As Point3d
            If _ctl.Count > 0 Then Return _ctl(index)
            ' control points of the interpolating curve: the ends and the Bezier handles between
            Dim Pts As List(Of Point3d) = FitPolygon()
            Return Pts(Math.Min(index, Pts.Count - 1))
        End Function
        ''' <summary>Moving a control point drops the fit data, as the curve no longer passes through it.</summary>
        Public Sub SetControlPointAt(index As Integer, point As Point3d)
            Touch()
            If _ctl.Count = 0 Then
                _ctl.AddRange(FitPolygon())
                _fit.Clear()
            End If
            _ctl(index) = point
        End Sub
        Private Function FitPolygon() As List(Of Point3d)
            Dim L As New List(Of Point3d) From {_fit(0)}
            L.AddRange(_fit)
            L.Add(_fit(_fit.Count - 1))
            Return L
        End Function

        ''' <summary>The curve as fine chords: through the fit points (Catmull-Rom, chord-length parameters)
        ''' or on the control points (de Boor).</summary>
        Friend Overrides Function Segs() As List(Of Seg)
            Dim Pts As New List(Of Point3d)
            Dim Prm As New List(Of Double)
            ' Between fit points the curve is a Catmull-Rom cubic sampled as 16 chords per span,
            ' with the running chord length as parameter. Its shape, length and parameters differ
            ' from the NURBS curve AutoCAD fits through the same points.
            If _fit.Count >= 2 Then
                Dim T As Double = 0
                For I As Integer = 0 To _fit.Count - 2
                    Dim P0 As Point3d = If(I = 0, _fit(0) + (_fit(0) - _fit(1)), _fit(I - 1))
                    Dim P1 As Point3d = _fit(I), P2 As Point3d = _fit(I + 1)
                    Dim P3 As Point3d = If(I + 2 < _fit.Count, _fit(I + 2), _fit(I + 1) + (_fit(I + 1) - _fit(I)))
                    If _closed AndAlso I = 0 AndAlso _fit.Count > 2 Then P0 = _fit(_fit.Count - 2)
                    If _closed AndAlso I + 2 >= _fit.Count AndAlso _fit.Count > 2 Then P3 = _fit(1)
                    Dim Chord As Double = P1.DistanceTo(P2)
                    Const K As Integer = 16
                    For J As Integer = If(I = 0, 0, 1) To K
                        Dim U As Double = J / K
                        Pts.Add(CatmullRom(P0, P1, P2, P3, U))
                        Prm.Add(T + Chord * U)
                    Next
                    T += Chord
                Next
            ElseIf _ctl.Count >= 2 Then
                Dim Kn As List(Of Double) = Knots()
                Dim Lo As Double = Kn(_degree), Hi As Double = Kn(Kn.Count - 1 - _degree)
                Dim N As Integer = Math.Max(32, _ctl.Count * 16)
                For J As Integer = 0 To N
                    Dim U As Double = Lo + (Hi - Lo) * J / N
                    Pts.Add(DeBoor(U, Kn))
                    Prm.Add(U)
                Next
            End If
            Dim L As New List(Of Seg)
            For I As Integer = 0 To Pts.Count - 2
                L.Add(Seg.Line(Pts(I), Pts(I + 1), Prm(I), Prm(I + 1)))
            Next
            Return L
        End Function

        Private Shared Function CatmullRom(p0 As Point3d, p1 As Point3d, p2 As Point3d, p3 As Point3d, u As Double) As Point3d
            Dim U2 As Double = u * u, U3 As Double = U2 * u
            Dim F0 As Double = -0.5 * U3 + U2 - 0.5 * u
            Dim F1 As Double = 1.5 * U3 - 2.5 * U2 + 1
            Dim F2 As Double = -1.5 * U3 + 2 * U2 + 0.5 * u
            Dim F3 As Double = 0.5 * U3 - 0.5 * U2
            Return New Point3d(F0 * p0.X + F1 * p1.X + F2 * p2.X + F3 * p3.X, F0 * p0.Y + F1 * p1.Y + F2 * p2.Y + F3 * p3.Y, F0 * p0.Z + F1 * p1.Z + F2 * p2.Z + F3 * p3.Z)
        End Function

        Private Function Knots() As List(Of Double)
            If _knots.Count = _ctl.Count + _degree + 1 Then Return _knots
            ' clamped uniform knots
            Dim K As New List(Of Double)
            Dim Inner As Integer = _ctl.Count - _degree - 1
            For I As Integer = 0 To _degree
                K.Add(0)
            Next
            For I As Integer = 1 To Inner
                K.Add(I)
            Next
            For I As Integer = 0 To _degree
                K.Add(Inner + 1)
            Next
            Return K
        End Function

        Private Function DeBoor(u As Double, kn As List(Of Double)) As Point3d
            Dim P As Integer = _degree
            Dim Kx As Integer = P
            While Kx < _ctl.Count - 1 AndAlso u >= kn(Kx + 1)
                Kx += 1
            End While
            Dim W As Func(Of Integer, Double) = Function(i) If(i < _weights.Count, _weights(i), 1.0)
            Dim D(P)() As Double
            For J As Integer = 0 To P
                Dim Idx As Integer = Math.Max(0, Math.Min(_ctl.Count - 1, J + Kx - P))
                Dim Pt As Point3d = _ctl(Idx)
                Dim Wt As Double = W(Idx)
                D(J) = {Pt.X * Wt, Pt.Y * Wt, Pt.Z * Wt, Wt}
            Next
            For R As Integer = 1 To P
                For J As Integer = P To R Step -1
                    Dim I As Integer = J + Kx - P
                    Dim Den As Double = kn(Math.Min(kn.Count - 1, I + P - R + 1)) - kn(Math.Max(0, I))
                    Dim A As Double = If(Den = 0, 0, (u - kn(Math.Max(0, I))) / Den)
                    For C As Integer = 0 To 3
                        D(J)(C) = (1 - A) * D(J - 1)(C) + A * D(J)(C)
                    Next
                Next
            Next
            Return New Point3d(D(P)(0) / D(P)(3), D(P)(1) / D(P)(3), D(P)(2) / D(P)(3))
        End Function

        Public Overrides ReadOnly Property Closed As Boolean
            Get
                Return _closed
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            For I As Integer = 0 To _fit.Count - 1
                _fit(I) = _fit(I).TransformBy(transform)
            Next
            For I As Integer = 0 To _ctl.Count - 1
                _ctl(I) = _ctl(I).TransformBy(transform)
            Next
        End Sub
        Public Overrides Sub ReverseCurve()
            Touch()
            _fit.Reverse()
            _ctl.Reverse()
            _weights.Reverse()
        End Sub
        Public Function ToPolyline() As Curve
            Dim Pts As New Point3dCollection()
            Dim S As List(Of Seg) = Segs()
            If S.Count > 0 Then Pts.Add(S(0).P0)
            For Each X As Seg In S
                Pts.Add(X.P1)
            Next
            Return New Polyline3d(Poly3dType.SimplePoly, Pts, False)
        End Function
    End Class

    ' ------------------------------------------------------------------------------------------------
    ' Lightweight polyline
    ' ------------------------------------------------------------------------------------------------

    ''' <summary>One vertex of a lightweight polyline: position in its plane, bulge and widths.</summary>
    Friend Structure PlVertex
        Friend Pt As Point2d
        Friend Bulge As Double
        Friend StartWidth As Double
        Friend EndWidth As Double
    End Structure

    Public Enum SegmentType
        Line = 0
        Arc = 1
        Coincident = 2
        Point = 3
        Empty = 4
    End Enum

    Public Class Polyline
        Inherits Curve
        Private _v As New List(Of PlVertex)
        Private _closed As Boolean
        Private _elevation As Double
        Private _normal As Vector3d = Vector3d.ZAxis
        Public Sub New()
        End Sub
        Public Sub New(vertices As Integer)
        End Sub

        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return _v.Count
            End Get
        End Property
        Public Shadows Property Closed As Boolean
            Get
                Return _closed
            End Get
            Set(value As Boolean)
                Touch()
                _closed = value
            End Set
        End Property
        Public Property Elevation As Double
            Get
                Return _elevation
            End Get
            Set(value As Double)
                Touch()
                _elevation = value
            End Set
        End Property
        Public Property Normal As Vector3d
            Get
                Return _normal
            End Get
            Set(value As Vector3d)
                Touch()
                _normal = value.GetNormal()
            End Set
        End Property
        Public Property Thickness As Double
        Public Property Plinegen As Boolean
        Public Property ConstantWidth As Double
            Get
                If _v.Count = 0 Then Return 0
                Dim W As Double = _v(0).StartWidth
                Return If(_v.All(Function(v) v.StartWidth = W AndAlso v.EndWidth = W), W, 0)
            End Get
            Set(value As Double)
                Touch()
                For I As Integer = 0 To _v.Count - 1
                    Dim V As PlVertex = _v(I)
                    V.StartWidth = value
                    V.EndWidth = value
                    _v(I) = V
                Next
            End Set
        End Property
        Public ReadOnly Property HasBulges As Boolean
            Get
                Return _v.Any(Function(v) v.Bulge <> 0)
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return TotalLength(Segs())
            End Get
        End Property

        Private Function ToWorld(p As Point2d) As Point3d
            Dim P3 As New Point3d(p.X, p.Y, _elevation)
            If IsZ(_normal) Then Return P3
            Return P3.TransformBy(OcsToWcs(_normal))
        End Function
        Private Function ToPlane(p As Point3d) As Point2d
            If IsZ(_normal) Then Return New Point2d(p.X, p.Y)
            Dim Q As Point3d = p.TransformBy(OcsToWcs(_normal).Inverse())
            Return New Point2d(Q.X, Q.Y)
        End Function
        Private Sub CheckIndex(index As Integer)
            If index < 0 OrElse index >= _v.Count Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidIndex)
        End Sub

        Public Sub AddVertexAt(index As Integer, pt As Point2d, bulge As Double, startWidth As Double, endWidth As Double)
            If index < 0 OrElse index > _v.Count Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidIndex)
            Touch()
            _v.Insert(index, New PlVertex With {.Pt = pt, .Bulge = bulge, .StartWidth = startWidth, .EndWidth = endWidth})
        End Sub
        Public Sub RemoveVertexAt(index As Integer)
            CheckIndex(index)
            Touch()
            _v.RemoveAt(index)
        End Sub
        Public Function GetPoint2dAt(index As Integer) As Point2d
            CheckIndex(index)
            Return _v(index).Pt
        End Function
        Public Function GetPoint3dAt(index As Integer) As Point3d
            CheckIndex(index)
            Return ToWorld(_v(index).Pt)
        End Function
        Public Sub SetPointAt(index As Integer, pt As Point2d)
            CheckIndex(index)
            Touch()
            Dim V As PlVertex = _v(index)
            V.Pt = pt
            _v(index) = V
        End Sub
        Public Function GetBulgeAt(index As Integer) As Double
            CheckIndex(index)
            Return _v(index).Bulge
        End Function
        Public Sub SetBulgeAt(index As Integer, bulge As Double)
            CheckIndex(index)
            Touch()
            Dim V As PlVertex = _v(index)
            V.Bulge = bulge
            _v(index) = V
        End Sub
        Public Function GetStartWidthAt(index As Integer) As Double
            CheckIndex(index)
            Return _v(index).StartWidth
        End Function
        Public Function GetEndWidthAt(index As Integer) As Double
            CheckIndex(index)
            Return _v(index).EndWidth
        End Function
        Public Sub SetStartWidthAt(index As Integer, startWidth As Double)
            CheckIndex(index)
            Touch()
            Dim V As PlVertex = _v(index)
            V.StartWidth = startWidth
            _v(index) = V
        End Sub
        Public Sub SetEndWidthAt(index As Integer, endWidth As Double)
            CheckIndex(index)
            Touch()
            Dim V As PlVertex = _v(index)
            V.EndWidth = endWidth
            _v(index) = V
        End Sub
        Public Function GetSegmentType(index As Integer) As SegmentType
            CheckIndex(index)
            If _v.Count = 1 Then Return SegmentType.Point
            If index = _v.Count - 1 AndAlso Not _closed Then Return SegmentType.Empty
            Dim Nx As PlVertex = _v((index + 1) Mod _v.Count)
            If _v(index).Pt.IsEqualTo(Nx.Pt) Then Return SegmentType.Coincident
            Return If(_v(index).Bulge = 0, SegmentType.Line, SegmentType.Arc)
        End Function
        Public Function GetArcSegmentAt(index As Integer) As CircularArc3d
            If GetSegmentType(index) <> SegmentType.Arc Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.WrongObjectType)
            Dim S As Seg = Segs()(index)
            Dim Ref As Vector3d = S.Ax
            If S.Sw >= 0 Then Return New CircularArc3d(S.C, S.Nrm, Ref, S.R, S.A0, S.A0 + S.Sw)
            Return New CircularArc3d(S.C, -S.Nrm, Ref.Mirror(S.Ay), S.R, -S.A0, -S.A0 - S.Sw)
        End Function

        Friend Overrides Function Segs() As List(Of Seg)
            Dim L As New List(Of Seg)
            Dim N As Integer = _v.Count
            Dim Count As Integer = If(_closed, N, N - 1)
            For I As Integer = 0 To Count - 1
                Dim A As PlVertex = _v(I), B As PlVertex = _v((I + 1) Mod N)
                L.Add(Seg.FromBulge(ToWorld(A.Pt), ToWorld(B.Pt), A.Bulge, _normal, I, I + 1))
            Next
            If L.Count = 0 AndAlso N = 1 Then L.Add(Seg.Line(ToWorld(_v(0).Pt), ToWorld(_v(0).Pt), 0, 0))
            Return L
        End Function
        Public Overrides ReadOnly Property StartParam As Double
            Get
                Return 0
            End Get
        End Property
        Public Overrides ReadOnly Property EndParam As Double
            Get
                Return If(_closed, _v.Count, Math.Max(0, _v.Count - 1))
            End Get
        End Property
        Public Overrides Property StartPoint As Point3d
            Get
                If _v.Count = 0 Then Throw Bad()
                Return ToWorld(_v(0).Pt)
            End Get
            Set(value As Point3d)
                SetPointAt(0, ToPlane(value))
            End Set
        End Property
        Public Overrides Property EndPoint As Point3d
            Get
                If _v.Count = 0 Then Throw Bad()
                Return If(_closed, ToWorld(_v(0).Pt), ToWorld(_v(_v.Count - 1).Pt))
            End Get
            Set(value As Point3d)
                SetPointAt(_v.Count - 1, ToPlane(value))
            End Set
        End Property
        Public Overrides ReadOnly Property Area As Double
            Get
                If _v.Count < 3 AndAlso Not HasBulges Then Return 0
                Return MyBase.Area
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            Dim Pts As New List(Of Point3d)
            For Each V As PlVertex In _v
                Pts.Add(ToWorld(V.Pt).TransformBy(transform))
            Next
            Dim N As Vector3d = _normal.TransformBy(transform)
            Dim Mirrored As Boolean = OcsXAxis(_normal).TransformBy(transform).CrossProduct(_normal.CrossProduct(OcsXAxis(_normal)).TransformBy(transform)).DotProduct(N) < 0
            Dim Scale As Double = If(_v.Count > 0, (Vector3d.XAxis.TransformBy(transform)).Length, 1)
            _normal = N.GetNormal()
            For I As Integer = 0 To _v.Count - 1
                Dim V As PlVertex = _v(I)
                V.Pt = ToPlane(Pts(I))
                If Mirrored Then V.Bulge = -V.Bulge
                V.StartWidth *= Scale
                V.EndWidth *= Scale
                _v(I) = V
            Next
            If Pts.Count > 0 Then
                If IsZ(_normal) Then
                    _elevation = Pts(0).Z
                Else
                    _elevation = Pts(0).TransformBy(OcsToWcs(_normal).Inverse()).Z
                End If
            End If
        End Sub
        Public Overrides Sub ReverseCurve()
            Touch()
            Dim N As Integer = _v.Count
            If N < 2 Then Return
            Dim Old As New List(Of PlVertex)(_v)
            Dim Cnt As Integer = If(_closed, N, N - 1)
            For I As Integer = 0 To N - 1
                Dim Src As PlVertex = Old(N - 1 - I)
                Dim V As PlVertex = Src
                ' the bulge of the segment that now starts here is the negated bulge of the one that ended here
                Dim PrevIdx As Integer = (N - 1 - I - 1 + N) Mod N
                V.Bulge = If(I < Cnt OrElse _closed, -Old(PrevIdx).Bulge, 0)
                If Not _closed AndAlso I = N - 1 Then V.Bulge = 0
                V.StartWidth = Old(PrevIdx).EndWidth
                V.EndWidth = Old(PrevIdx).StartWidth
                _v(I) = V
            Next
        End Sub

        ''' <summary>Offset: each piece moved to the side, neighbours joined where their lines meet.</summary>
        Public Overrides Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            Dim S As List(Of Seg) = Segs()
            If S.Count = 0 Then Throw Bad()
            ' Only two neighbouring straight pieces are moved onto their crossing. Where an arc
            ' meets a piece, the ends are linked by a plain straight vertex, and arcs whose radius
            ' falls to zero or below are dropped. Loops are never trimmed, whereas AutoCAD's
            ' offset also brings arcs to meet their neighbours and trims away the loops an offset
            ' can form.
            Dim Moved As New List(Of Seg)
            For Each X As Seg In S
                If X.IsArc Then
                    Dim R As Double = X.R + offsetDist * Math.Sign(X.Sw)
                    If R <= 0 Then Continue For
                    Dim Y As Seg = Seg.Arc(X.C, R, X.Nrm, X.A0, X.Sw, X.T0, X.T1)
                    Y.A0 = X.A0
                    Moved.Add(Y)
                Else
                    Dim D As Vector3d = X.P1 - X.P0
                    If D.Length = 0 Then Continue For
                    Dim Right As Vector3d = D.GetNormal().CrossProduct(_normal).GetNormal() * offsetDist
                    Moved.Add(Seg.Line(X.P0 + Right, X.P1 + Right, X.T0, X.T1))
                End If
            Next
            If Moved.Count = 0 Then Throw Bad()
            ' join neighbouring moved lines at their crossing
            Dim Starts As New List(Of Point3d), Ends As New List(Of Point3d)
            For Each M As Seg In Moved
                Starts.Add(M.P0)
                Ends.Add(M.P1)
            Next
            For I As Integer = 0 To Moved.Count - 1
                Dim J As Integer = I + 1
                If J = Moved.Count Then
                    If Not _closed Then Exit For
                    J = 0
                End If
                Dim A As Seg = Moved(I), B As Seg = Moved(J)
                If Not A.IsArc AndAlso Not B.IsArc Then
                    Dim Hit As New List(Of Point3d)
                    Geo.Intersect(A, B, True, True, True, Hit)
                    If Hit.Count = 1 Then
                        Ends(I) = Hit(0)
                        Starts(J) = Hit(0)
                    End If
                End If
            Next
            Dim P As New Polyline()
            P.CopyEntityProperties(Me)
            P._normal = _normal
            P._elevation = _elevation
            For I As Integer = 0 To Moved.Count - 1
                Dim M As Seg = Moved(I)
                P._v.Add(New PlVertex With {.Pt = ToPlane(Starts(I)), .Bulge = M.Bulge})
                Dim Nx As Integer = I + 1
                Dim NextStart As Point3d = If(Nx < Moved.Count, Starts(Nx), If(_closed, Starts(0), Ends(I)))
                If Not Ends(I).IsEqualTo(NextStart) Then P._v.Add(New PlVertex With {.Pt = ToPlane(Ends(I))})
            Next
            If Not _closed Then
                Dim LastEnd As Point3d = Ends(Moved.Count - 1)
                If P._v.Count = 0 OrElse Not ToWorld(P._v(P._v.Count - 1).Pt).IsEqualTo(LastEnd) Then P._v.Add(New PlVertex With {.Pt = ToPlane(LastEnd)})
            End If
            P._closed = _closed
            Return New DBObjectCollection() From {P}
        End Function

        Friend Overrides Function Piece(fromParam As Double, toParam As Double) As Curve
            Dim P As New Polyline()
            P.CopyEntityProperties(Me)
            P._normal = _normal
            P._elevation = _elevation
            Dim S As List(Of Seg) = SegsBetween(fromParam, toParam)
            For Each X As Seg In S
                P._v.Add(New PlVertex With {.Pt = ToPlane(X.P0), .Bulge = X.Bulge})
            Next
            If S.Count > 0 Then P._v.Add(New PlVertex With {.Pt = ToPlane(S(S.Count - 1).P1)})
            Return P
        End Function

        Public Overrides Sub Extend(extendStart As Boolean, toPoint As Point3d)
            If extendStart Then SetPointAt(0, ToPlane(toPoint)) Else SetPointAt(_v.Count - 1, ToPlane(toPoint))
        End Sub

        ''' <summary>Joins a line, arc or polyline that meets an end of this one, in this one's plane.</summary>
        Public Overrides Sub JoinEntity(secondaryEntity As Entity)
            Dim C As Curve = TryCast(secondaryEntity, Curve)
            If C Is Nothing OrElse _v.Count = 0 Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput)
            Dim S As List(Of Seg) = C.Segs()
            If S.Count = 0 Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput)
            For Each X As Seg In S
                If X.IsArc AndAlso Math.Abs(Math.Abs(X.Nrm.DotProduct(_normal)) - 1) > 0.000000001 Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput)
                For Each P As Point3d In {X.P0, X.P1}
                    If Math.Abs(ToPlaneZ(P) - _elevation) > 0.000001 Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput)
                Next
            Next
            If _closed Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput)
            Dim Tol As New Tolerance(0.000000001, 0.000001)
            Dim MyStart As Point3d = StartPoint, MyEnd As Point3d = EndPoint
            Dim AtEnd As Boolean
            If S(0).P0.IsEqualTo(MyEnd, Tol) Then
                AtEnd = True
            ElseIf S(S.Count - 1).P1.IsEqualTo(MyEnd, Tol) Then
                AtEnd = True
                S = Enumerable.Reverse(S).Select(Function(x) x.Reversed()).ToList()
            ElseIf S(S.Count - 1).P1.IsEqualTo(MyStart, Tol) Then
                AtEnd = False
            ElseIf S(0).P0.IsEqualTo(MyStart, Tol) Then
                AtEnd = False
                S = Enumerable.Reverse(S).Select(Function(x) x.Reversed()).ToList()
            Else
                Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput)
            End If
            Touch()
            ' a bulge about the opposite normal turns the other way
            Dim Flip As Double = 1
            If AtEnd Then
                For Each X As Seg In S
                    If X.IsArc Then Flip = Math.Sign(X.Nrm.DotProduct(_normal))
                    Dim V As PlVertex = _v(_v.Count - 1)
                    V.Bulge = X.Bulge * Flip
                    _v(_v.Count - 1) = V
                    _v.Add(New PlVertex With {.Pt = ToPlane(X.P1)})
                    Flip = 1
                Next
            Else
                Dim Add As New List(Of PlVertex)
                For Each X As Seg In S
                    Dim F As Double = If(X.IsArc, Math.Sign(X.Nrm.DotProduct(_normal)), 1)
                    Add.Add(New PlVertex With {.Pt = ToPlane(X.P0), .Bulge = X.Bulge * F})
                Next
                _v.InsertRange(0, Add)
            End If
            If _v.Count > 2 AndAlso _v(0).Pt.IsEqualTo(_v(_v.Count - 1).Pt) Then
                _v.RemoveAt(_v.Count - 1)
                _closed = True
            End If
        End Sub

        Private Function ToPlaneZ(p As Point3d) As Double
            If IsZ(_normal) Then Return p.Z
            Return p.TransformBy(OcsToWcs(_normal).Inverse()).Z
        End Function

        Public Overrides Function Explode(entitySet As DBObjectCollection) As Boolean
            For Each X As Seg In Segs()
                Dim E As Entity
                If X.IsArc Then
                    Dim A As New Arc()
                    Dim Sx As Seg = If(X.Sw >= 0, X, X.Reversed())
                    A = New Arc(Sx.C, Sx.Nrm, Sx.R, NormalizeAngle(Sx.AngleOf(Sx.P0) + AngleOffset(Sx)), NormalizeAngle(Sx.AngleOf(Sx.P1) + AngleOffset(Sx)))
                    E = A
                Else
                    E = New Line(X.P0, X.P1)
                End If
                E.CopyEntityProperties(Me)
                entitySet.Add(E)
            Next
            Return True
        End Function

        ''' <summary>Offset between a piece's own angle frame and the OCS frame of its normal (the same frame: 0).</summary>
        Private Shared Function AngleOffset(s As Seg) As Double
            Return 0
        End Function
    End Class

    ' ------------------------------------------------------------------------------------------------
    ' Old-style polylines with vertex objects
    ' ------------------------------------------------------------------------------------------------

    Public Enum Poly2dType
        SimplePoly = 0
        FitCurvePoly = 1
        QuadSplinePoly = 2
        CubicSplinePoly = 3
    End Enum

    Public Enum Poly3dType
        SimplePoly = 0
        QuadSplinePoly = 1
        CubicSplinePoly = 2
    End Enum

    Public Enum Vertex3dType
        SimpleVertex = 0
        ControlVertex = 1
        FitVertex = 2
    End Enum

    Public Enum Vertex2dType
        SimpleVertex = 0
        SplineControlVertex = 3
    End Enum

    Public MustInherit Class Vertex
        Inherits Entity
        Friend Overrides Function ExtentsOrEmpty() As Extents3d
            Return New Extents3d()
        End Function
    End Class

    Public Class Vertex2d
        Inherits Vertex
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d, bulge As Double, startWidth As Double, endWidth As Double, tangent As Double)
            Me.Position = position
            Me.Bulge = bulge
            Me.StartWidth = startWidth
            Me.EndWidth = endWidth
            Me.Tangent = tangent
        End Sub
        Public Property Position As Point3d
        Public Property Bulge As Double
        Public Property StartWidth As Double
        Public Property EndWidth As Double
        Public Property Tangent As Double
        Public Property VertexType As Vertex2dType = Vertex2dType.SimpleVertex
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            Position = Position.TransformBy(transform)
        End Sub
    End Class

    Public Class PolylineVertex3d
        Inherits Vertex
        Public Sub New()
        End Sub
        Public Sub New(point As Point3d)
            Position = point
        End Sub
        Public Property Position As Point3d
        Public Property VertexType As Vertex3dType = Vertex3dType.SimpleVertex
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            Position = Position.TransformBy(transform)
        End Sub
    End Class

    ''' <summary>A polyline whose vertices are objects of their own, listed by id once it is in a drawing.</summary>
    Public MustInherit Class VertexPolyline
        Inherits Curve
        Implements IEnumerable

        Friend Verts As New List(Of Vertex)
        Private _closed As Boolean

        Public Shadows Property Closed As Boolean
            Get
                Return _closed
            End Get
            Set(value As Boolean)
                Touch()
                _closed = value
            End Set
        End Property

        Friend Function LiveVerts() As List(Of Vertex)
            Return Verts.Where(Function(v) Not v.IsErased).ToList()
        End Function

        Friend Sub AddVertexObject(v As Vertex)
            Touch()
            v.OwnerSlot = Slot
            Verts.Add(v)
            If Slot IsNot Nothing AndAlso v.Slot Is Nothing Then
                v.Layer = Layer
                Slot.Db.Hook(v)
            End If
        End Sub

        Friend Overrides Sub OnAppended()
            For Each V As Vertex In Verts
                V.OwnerSlot = Slot
                If V.Slot Is Nothing Then
                    V.ApplyDefaults(Slot.Db)
                    V.Layer = Layer
                    Slot.Db.Hook(V)
                End If
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            If Slot Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotInDatabase)
            Return LiveVerts().Select(Function(v) v.ObjectId).ToList().GetEnumerator()
        End Function

        Friend Shared Sub CloneVertsInto(src As VertexPolyline, dst As VertexPolyline)
            dst.Verts = New List(Of Vertex)
            For Each V As Vertex In src.LiveVerts()
                dst.Verts.Add(DirectCast(V.Clone(), Vertex))
            Next
        End Sub

        Public Overrides Function Clone() As Object
            Dim C As VertexPolyline = DirectCast(MyBase.Clone(), VertexPolyline)
            CloneVertsInto(Me, C)
            Return C
        End Function

        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            For Each V As Vertex In LiveVerts()
                Dim Tr As Transaction = V.TopTransactionOf()
                If Tr IsNot Nothing Then Tr.Remember(V)
                V.TransformBy(transform)
            Next
        End Sub

        Public Overrides Sub [Erase](erasing As Boolean)
            MyBase.Erase(erasing)
        End Sub

        Public Overrides Function Explode(entitySet As DBObjectCollection) As Boolean
            For Each X As Seg In Segs()
                Dim E As Entity
                If X.IsArc Then
                    Dim Sx As Seg = If(X.Sw >= 0, X, X.Reversed())
                    E = New Arc(Sx.C, Sx.Nrm, Sx.R, NormalizeAngle(Sx.AngleOf(Sx.P0)), NormalizeAngle(Sx.AngleOf(Sx.P1)))
                Else
                    E = New Line(X.P0, X.P1)
                End If
                E.CopyEntityProperties(Me)
                entitySet.Add(E)
            Next
            Return True
        End Function

        Public ReadOnly Property Length As Double
            Get
                Return TotalLength(Segs())
            End Get
        End Property
    End Class

    Public Class Polyline3d
        Inherits VertexPolyline
        Public Sub New()
        End Sub
        Public Sub New(polyType As Poly3dType, vertices As Point3dCollection, closed As Boolean)
            Me.PolyType = polyType
            For Each P As Point3d In vertices
                Verts.Add(New PolylineVertex3d(P))
            Next
            Me.Closed = closed
        End Sub
        Public Property PolyType As Poly3dType
        Public Function AppendVertex(vertexToAppend As PolylineVertex3d) As ObjectId
            AddVertexObject(vertexToAppend)
            Return vertexToAppend.ObjectId
        End Function
        Friend Function Positions() As List(Of Point3d)
            Return LiveVerts().Select(Function(v) DirectCast(v, PolylineVertex3d).Position).ToList()
        End Function
        Friend Overrides Function Segs() As List(Of Seg)
            Dim P As List(Of Point3d) = Positions()
            Dim L As New List(Of Seg)
            For I As Integer = 0 To P.Count - 2
                L.Add(Seg.Line(P(I), P(I + 1), I, I + 1))
            Next
            If Closed AndAlso P.Count > 1 Then L.Add(Seg.Line(P(P.Count - 1), P(0), P.Count - 1, P.Count))
            If L.Count = 0 AndAlso P.Count = 1 Then L.Add(Seg.Line(P(0), P(0), 0, 0))
            Return L
        End Function
        Public Overrides ReadOnly Property StartParam As Double
            Get
                Return 0
            End Get
        End Property
        Public Overrides ReadOnly Property EndParam As Double
            Get
                Dim N As Integer = LiveVerts().Count
                Return If(Closed, N, Math.Max(0, N - 1))
            End Get
        End Property
        Public Overrides ReadOnly Property Area As Double
            Get
                If Positions().Count < 3 Then Return 0
                Return MyBase.Area
            End Get
        End Property
        Public Overrides Sub ReverseCurve()
            Touch()
            Verts.Reverse()
        End Sub
        Friend Overrides Function Piece(fromParam As Double, toParam As Double) As Curve
            Dim S As List(Of Seg) = SegsBetween(fromParam, toParam)
            Dim Pts As New Point3dCollection()
            For Each X As Seg In S
                Pts.Add(X.P0)
            Next
            If S.Count > 0 Then Pts.Add(S(S.Count - 1).P1)
            Dim P As New Polyline3d(Poly3dType.SimplePoly, Pts, False)
            P.CopyEntityProperties(Me)
            Return P
        End Function
        Public Overrides Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            ' offsets in plan, keeping each vertex's height
            Dim P As List(Of Point3d) = Positions()
            Dim Pl As New Polyline()
            For I As Integer = 0 To P.Count - 1
                Pl.AddVertexAt(I, New Point2d(P(I).X, P(I).Y), 0, 0, 0)
            Next
            Pl.Closed = Closed
            Dim Flat As Polyline = DirectCast(Pl.GetOffsetCurves(offsetDist)(0), Polyline)
            Dim Pts As New Point3dCollection()
            For I As Integer = 0 To Flat.NumberOfVertices - 1
                Dim Q As Point2d = Flat.GetPoint2dAt(I)
                Pts.Add(New Point3d(Q.X, Q.Y, P(Math.Min(I, P.Count - 1)).Z))
            Next
            Dim R As New Polyline3d(Poly3dType.SimplePoly, Pts, Closed)
            R.CopyEntityProperties(Me)
            Return New DBObjectCollection() From {R}
        End Function
        ''' <summary>Joins a line or straight polyline that meets an end of this one.</summary>
        Public Overrides Sub JoinEntity(secondaryEntity As Entity)
            Dim C As Curve = TryCast(secondaryEntity, Curve)
            If C Is Nothing OrElse Closed Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput)
            Dim S As List(Of Seg) = C.Segs()
            If S.Count = 0 OrElse S.Any(Function(x) x.IsArc) Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput)
            Dim Pts As List(Of Point3d) = Positions()
            If Pts.Count = 0 Then Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput)
            Dim Tol As New Tolerance(0.000000001, 0.000001)
            Dim Other As New List(Of Point3d) From {S(0).P0}
            Other.AddRange(S.Select(Function(x) x.P1))
            Touch()
            If Other(0).IsEqualTo(Pts(Pts.Count - 1), Tol) Then
                For Each P As Point3d In Other.Skip(1)
                    AddVertexObject(New PolylineVertex3d(P))
                Next
            ElseIf Other(Other.Count - 1).IsEqualTo(Pts(Pts.Count - 1), Tol) Then
                For Each P As Point3d In Enumerable.Reverse(Other).Skip(1)
                    AddVertexObject(New PolylineVertex3d(P))
                Next
            ElseIf Other(Other.Count - 1).IsEqualTo(Pts(0), Tol) OrElse Other(0).IsEqualTo(Pts(0), Tol) Then
                If Other(0).IsEqualTo(Pts(0), Tol) Then Other.Reverse()
                Other.RemoveAt(Other.Count - 1)
                Dim At As Integer = 0
                For Each P As Point3d In Other
                    Dim V As New PolylineVertex3d(P)
                    AddVertexObject(V)
                    Verts.Remove(V)
                    Verts.Insert(At, V)
                    At += 1
                Next
            Else
                Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput)
            End If
        End Sub

        Public Sub Straighten()
            PolyType = Poly3dType.SimplePoly
        End Sub
    End Class

    Public Class Polyline2d
        Inherits VertexPolyline
        Private _normal As Vector3d = Vector3d.ZAxis
        Public Sub New()
        End Sub
        Public Sub New(type As Poly2dType, vertices As Point3dCollection, elevation As Double, closed As Boolean, startWidth As Double, endWidth As Double, bulges As DoubleCollection)
            PolyType = type
            Me.Elevation = elevation
            Dim I As Integer = 0
            For Each P As Point3d In vertices
                Dim B As Double = If(bulges IsNot Nothing AndAlso I < bulges.Count, bulges(I), 0)
                Verts.Add(New Vertex2d(New Point3d(P.X, P.Y, elevation), B, startWidth, endWidth, 0))
                I += 1
            Next
            Me.Closed = closed
            DefaultStartWidth = startWidth
            DefaultEndWidth = endWidth
        End Sub
        Public Property PolyType As Poly2dType
        Public Property Elevation As Double
        Public Property Thickness As Double
        Public Property DefaultStartWidth As Double
        Public Property DefaultEndWidth As Double
        Public Property Normal As Vector3d
            Get
                Return _normal
            End Get
            Set(value As Vector3d)
                _normal = value.GetNormal()
            End Set
        End Property
        Public Property ConstantWidth As Double
            Get
                Return DefaultStartWidth
            End Get
            Set(value As Double)
                DefaultStartWidth = value
                DefaultEndWidth = value
                For Each V As Vertex2d In VertexObjects()
                    V.StartWidth = value
                    V.EndWidth = value
                Next
            End Set
        End Property
        Friend Function VertexObjects() As List(Of Vertex2d)
            Return LiveVerts().Cast(Of Vertex2d)().ToList()
        End Function
        Public Function AppendVertex(vertexToAppend As Vertex2d) As ObjectId
            AddVertexObject(vertexToAppend)
            Return vertexToAppend.ObjectId
        End Function
        ''' <summary>A vertex's point in the world: its position is in the polyline's plane at the elevation.</summary>
        Public Function VertexPosition(vertex As Vertex2d) As Point3d
            Dim P As New Point3d(vertex.Position.X, vertex.Position.Y, Elevation)
            If IsZ(_normal) Then Return P
            Return P.TransformBy(OcsToWcs(_normal))
        End Function
        Friend Overrides Function Segs() As List(Of Seg)
            Dim V As List(Of Vertex2d) = VertexObjects()
            Dim L As New List(Of Seg)
            Dim Count As Integer = If(Closed, V.Count, V.Count - 1)
            For I As Integer = 0 To Count - 1
                Dim A As Vertex2d = V(I), B As Vertex2d = V((I + 1) Mod V.Count)
                L.Add(Seg.FromBulge(VertexPosition(A), VertexPosition(B), A.Bulge, _normal, I, I + 1))
            Next
            If L.Count = 0 AndAlso V.Count = 1 Then L.Add(Seg.Line(VertexPosition(V(0)), VertexPosition(V(0)), 0, 0))
            Return L
        End Function
        Public Overrides ReadOnly Property StartParam As Double
            Get
                Return 0
            End Get
        End Property
        Public Overrides ReadOnly Property EndParam As Double
            Get
                Dim N As Integer = LiveVerts().Count
                Return If(Closed, N, Math.Max(0, N - 1))
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Touch()
            Dim Pts As List(Of Point3d) = VertexObjects().Select(Function(v) VertexPosition(v).TransformBy(transform)).ToList()
            _normal = _normal.TransformBy(transform).GetNormal()
            Dim Back As Matrix3d = If(IsZ(_normal), Matrix3d.Identity, OcsToWcs(_normal).Inverse())
            Dim I As Integer = 0
            For Each V As Vertex2d In VertexObjects()
                Dim Tr As Transaction = V.TopTransactionOf()
                If Tr IsNot Nothing Then Tr.Remember(V)
                Dim Q As Point3d = Pts(I).TransformBy(Back)
                V.Position = New Point3d(Q.X, Q.Y, 0)
                If I = 0 Then Elevation = Q.Z
                I += 1
            Next
        End Sub
        Public Overrides Sub ReverseCurve()
            Touch()
            Dim V As List(Of Vertex2d) = VertexObjects()
            Dim Bulges As List(Of Double) = V.Select(Function(x) x.Bulge).ToList()
            Verts.Reverse()
            Dim N As Integer = V.Count
            Dim R As List(Of Vertex2d) = VertexObjects()
            For I As Integer = 0 To N - 1
                Dim Prev As Integer = (N - 1 - I - 1 + N) Mod N
                R(I).Bulge = If(Not Closed AndAlso I = N - 1, 0, -Bulges(Prev))
            Next
        End Sub
        Friend Overrides Function Piece(fromParam As Double, toParam As Double) As Curve
            Dim S As List(Of Seg) = SegsBetween(fromParam, toParam)
            Dim P As New Polyline2d()
            P.CopyEntityProperties(Me)
            P._normal = _normal
            P.Elevation = Elevation
            Dim Back As Matrix3d = If(IsZ(_normal), Matrix3d.Identity, OcsToWcs(_normal).Inverse())
            For Each X As Seg In S
                Dim Q As Point3d = X.P0.TransformBy(Back)
                P.Verts.Add(New Vertex2d(New Point3d(Q.X, Q.Y, 0), X.Bulge, 0, 0, 0))
            Next
            If S.Count > 0 Then
                Dim Q As Point3d = S(S.Count - 1).P1.TransformBy(Back)
                P.Verts.Add(New Vertex2d(New Point3d(Q.X, Q.Y, 0), 0, 0, 0, 0))
            End If
            Return P
        End Function
        Public Sub Straighten()
            PolyType = Poly2dType.SimplePoly
        End Sub
    End Class

End Namespace
