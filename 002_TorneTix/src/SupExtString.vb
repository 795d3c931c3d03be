''' <summary>Text pieces the forms put together.</summary>
Public NotInheritable Class SupExtString

    Private Sub New()
    End Sub

    ''' <summary>One space.</summary>
    Public Const Space As String = " "

End Class
