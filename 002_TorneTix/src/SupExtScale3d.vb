Imports Autodesk.AutoCAD.Geometry

''' <summary>Helpers for scale factors.</summary>
Public NotInheritable Class SupExtScale3d

    Private Sub New()
    End Sub

    ''' <summary>The mean of the three factors.</summary>
    Public Shared Function Average(ByVal SclVal As Scale3d) As Double
        Return (SclVal.X + SclVal.Y + SclVal.Z) / 3
    End Function

End Class
