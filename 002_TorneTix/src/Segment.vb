Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' A straight (or, with BulFac, circular) piece from BegPnt to EndPnt. BegInd and EndInd carry the
''' indices of the ends in a point list where the segment comes from one (a triangle side); an
''' EndInd of -1 marks an open end. TagDbl carries a value for the caller, such as the contour level.
''' A reference type: changes through a list element stay in the list.
''' </summary>
Public Class Segment

    Public Property BegPnt As Point3d
    Public Property EndPnt As Point3d
    Public Property BegInd As Integer
    Public Property EndInd As Integer
    Public Property BulFac As Double
    Public Property TagDbl As Double

    Public Sub New()
    End Sub

    Public Sub New(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d)
        Me.BegPnt = BegPnt
        Me.EndPnt = EndPnt
    End Sub

    Public Sub New(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal BulFac As Double)
        Me.New(BegPnt, EndPnt)
        Me.BulFac = BulFac
    End Sub

    Public Sub New(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal BegInd As Integer, ByVal EndInd As Integer)
        Me.New(BegPnt, EndPnt)
        Me.BegInd = BegInd
        Me.EndInd = EndInd
    End Sub

    Public Sub New(ByVal BegX As Double, ByVal BegY As Double, ByVal BegZ As Double,
                   ByVal EndX As Double, ByVal EndY As Double, ByVal EndZ As Double)
        Me.New(New Point3d(BegX, BegY, BegZ), New Point3d(EndX, EndY, EndZ))
    End Sub

    ''' <summary>
    ''' Plan length of the chord.
    ''' </summary>
    Public ReadOnly Property Length2D As Double
        Get
            Return Math.Sqrt((EndPnt.X - BegPnt.X) ^ 2 + (EndPnt.Y - BegPnt.Y) ^ 2)
        End Get
    End Property

    ''' <summary>
    ''' Point halfway between the ends, elevation included.
    ''' </summary>
    Public ReadOnly Property MidPnt As Point3d
        Get
            Return New Point3d((BegPnt.X + EndPnt.X) / 2.0, (BegPnt.Y + EndPnt.Y) / 2.0, (BegPnt.Z + EndPnt.Z) / 2.0)
        End Get
    End Property

    ''' <summary>
    ''' Rise over plan length (0.05 for 5%); 0 when the ends share a plan location.
    ''' </summary>
    Public ReadOnly Property Slope As Double
        Get
            Dim LenVal As Double = Length2D
            If LenVal = 0.0 Then Return 0.0
            Return (EndPnt.Z - BegPnt.Z) / LenVal
        End Get
    End Property

    Public ReadOnly Property IsFlat As Boolean
        Get
            Return BegPnt.Z = EndPnt.Z
        End Get
    End Property

    Public ReadOnly Property IsUphill As Boolean
        Get
            Return EndPnt.Z > BegPnt.Z
        End Get
    End Property

    ''' <summary>
    ''' Swaps the ends in place (with their indices); a bulge changes sign.
    ''' </summary>
    Public Sub Reverse()
        Dim TmpPnt As Point3d = BegPnt : BegPnt = EndPnt : EndPnt = TmpPnt
        Dim TmpInd As Integer = BegInd : BegInd = EndInd : EndInd = TmpInd
        BulFac = -BulFac
    End Sub

    ''' <summary>
    ''' A reversed copy; this segment is left as it is.
    ''' </summary>
    Public Function Reversed() As Segment
        Dim RevSeg As New Segment(EndPnt, BegPnt, EndInd, BegInd)
        RevSeg.BulFac = -BulFac
        RevSeg.TagDbl = TagDbl
        Return RevSeg
    End Function

    ''' <summary>
    ''' Orders the ends so the lower one (by X, then Y, then Z) begins the segment; the same side
    ''' stored in either direction then reads alike.
    ''' </summary>
    Public Sub Normalize()
        If EndPnt.X < BegPnt.X OrElse (EndPnt.X = BegPnt.X AndAlso (EndPnt.Y < BegPnt.Y OrElse (EndPnt.Y = BegPnt.Y AndAlso EndPnt.Z < BegPnt.Z))) Then
            Reverse()
        End If
    End Sub

    ''' <summary>
    ''' 1 when OthSeg has the same ends in plan in the same direction, -1 in the opposite
    ''' direction, 0 otherwise.
    ''' </summary>
    Public Function Compare2d(ByVal OthSeg As Segment) As Integer
        Dim ThsBeg As New Point2d(BegPnt.X, BegPnt.Y), ThsEnd As New Point2d(EndPnt.X, EndPnt.Y)
        Dim OthBeg As New Point2d(OthSeg.BegPnt.X, OthSeg.BegPnt.Y), OthEnd As New Point2d(OthSeg.EndPnt.X, OthSeg.EndPnt.Y)
        If ThsBeg.IsEqualTo(OthBeg) AndAlso ThsEnd.IsEqualTo(OthEnd) Then Return 1
        If ThsBeg.IsEqualTo(OthEnd) AndAlso ThsEnd.IsEqualTo(OthBeg) Then Return -1
        Return 0
    End Function

    ''' <summary>
    ''' True when both segments join the same two points, in either direction: by their indices
    ''' when both carry them, otherwise by their plan locations.
    ''' </summary>
    Public Function CompareId(ByVal OthSeg As Segment) As Boolean
        If BegInd >= 0 AndAlso EndInd >= 0 AndAlso OthSeg.BegInd >= 0 AndAlso OthSeg.EndInd >= 0 AndAlso
           Not (BegInd = 0 AndAlso EndInd = 0) Then
            Return (BegInd = OthSeg.BegInd AndAlso EndInd = OthSeg.EndInd) OrElse
                   (BegInd = OthSeg.EndInd AndAlso EndInd = OthSeg.BegInd)
        End If
        Return Compare2d(OthSeg) <> 0
    End Function

    ''' <summary>
    ''' Plan crossing of the lines through this segment and OthSeg; the origin (an unset point)
    ''' when they are parallel.
    ''' </summary>
    Public Function IntersectPoint(ByVal OthSeg As Segment) As Point2d
        Dim Dx1 As Double = EndPnt.X - BegPnt.X, Dy1 As Double = EndPnt.Y - BegPnt.Y
        Dim Dx2 As Double = OthSeg.EndPnt.X - OthSeg.BegPnt.X, Dy2 As Double = OthSeg.EndPnt.Y - OthSeg.BegPnt.Y
        Dim DenVal As Double = Dx1 * Dy2 - Dy1 * Dx2
        If Math.Abs(DenVal) <= 1.0E-12 * (Math.Abs(Dx1) + Math.Abs(Dy1)) * (Math.Abs(Dx2) + Math.Abs(Dy2)) Then
            Return New Point2d()
        End If
        Dim ParVal As Double = ((OthSeg.BegPnt.X - BegPnt.X) * Dy2 - (OthSeg.BegPnt.Y - BegPnt.Y) * Dx2) / DenVal
        Return New Point2d(BegPnt.X + ParVal * Dx1, BegPnt.Y + ParVal * Dy1)
    End Function

End Class
