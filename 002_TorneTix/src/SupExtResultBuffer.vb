Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>Helpers for the values of result buffers (xdata and xrecords).</summary>
Public NotInheritable Class SupExtResultBuffer

    Private Sub New()
    End Sub

    ''' <summary>
    ''' True when the value names the same handle as ChkHnd (a Handle, an ObjectId or a
    ''' hexadecimal handle text); hexadecimal texts are compared without regard to case.
    ''' </summary>
    Public Shared Function HandleEquals(ByVal TypVal As TypedValue, ByVal ChkHnd As Object) As Boolean
        Return HandleText(TypVal.Value).Equals(HandleText(ChkHnd), StringComparison.OrdinalIgnoreCase)
    End Function

    Private Shared Function HandleText(ByVal HndVal As Object) As String
        If HndVal Is Nothing Then Return ""
        If TypeOf HndVal Is Handle Then Return CType(HndVal, Handle).Value.ToString("X")
        If TypeOf HndVal Is ObjectId Then Return CType(HndVal, ObjectId).Handle.Value.ToString("X")
        Return CStr(HndVal).Trim.TrimStart("0"c)
    End Function

End Class
