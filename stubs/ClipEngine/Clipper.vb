' Stand-in for the outside polygon clipping library ClipEngine (Clipper 6 interface): boolean operations on integer paths, handed on to Clipper2.
Imports Clipper2Lib

Namespace ClipEngine

  Public Enum ClipType
    ctIntersection
    ctUnion
    ctDifference
    ctXor
  End Enum

  Public Enum PolyType
    ptSubject
    ptClip
  End Enum

  Public Enum PolyFillType
    pftEvenOdd
    pftNonZero
    pftPositive
    pftNegative
  End Enum

  Public Structure IntPoint
    Public X As Long
    Public Y As Long
    Public Sub New(ByVal X As Long, ByVal Y As Long)
      Me.X = X : Me.Y = Y
    End Sub
  End Structure

  ''' <summary>Collects subject and clip paths; Execute gives the closed result paths.</summary>
  Public Class Clipper

    Private ReadOnly _Engine As New Clipper64

    ''' <summary>InitOptions (reverse solution, strictly simple, preserve collinear) are all off when 0.</summary>
    Public Sub New(Optional ByVal InitOptions As Integer = 0)
      _Engine.ReverseSolution = (InitOptions And 1) <> 0
      _Engine.PreserveCollinear = (InitOptions And 4) <> 0
    End Sub

    Public Function AddPath(ByVal Pg As List(Of IntPoint), ByVal PolyTyp As PolyType, ByVal Closed As Boolean) As Boolean
      If Pg Is Nothing OrElse Pg.Count < If(Closed, 3, 2) Then Return False
      Dim Pth As New Path64(Pg.Count)
      For Each Pnt As IntPoint In Pg
        Pth.Add(New Point64(Pnt.X, Pnt.Y))
      Next
      If PolyTyp = PolyType.ptClip Then
        _Engine.AddClip(Pth)
      ElseIf Closed Then
        _Engine.AddSubject(Pth)
      Else
        _Engine.AddOpenSubject(Pth)
      End If
      Return True
    End Function

    Public Function Execute(ByVal ClipTyp As ClipType, ByVal Solution As List(Of List(Of IntPoint)), ByVal FillTyp As PolyFillType) As Boolean
      Dim Res As New Paths64
      Dim Ok As Boolean = _Engine.Execute(CType(CInt(ClipTyp) + 1, Clipper2Lib.ClipType), CType(CInt(FillTyp), FillRule), Res)
      Solution.Clear()
      For Each Pth As Path64 In Res
        Solution.Add(Pth.Select(Function(P) New IntPoint(P.X, P.Y)).ToList)
      Next
      Return Ok
    End Function

  End Class

End Namespace
