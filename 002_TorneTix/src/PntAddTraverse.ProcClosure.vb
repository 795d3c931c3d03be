' Adds to the form a helper that tells whether a string holds any character other than "0", plus
' an empty click handler.
Partial Public Class PntAddTraverse
    Inherits System.Windows.Forms.Form

    Private Function NotAllZero(ByVal ChkStr As String) As Boolean

        ' Return true if any character in string is not zero

        NotAllZero = False

        ' Empty input skips the loop and returns False; "000" gives False, while "010" returns
        ' True at position 2.
        For I As Short = 1 To Len(ChkStr)
            If Mid(ChkStr, I, 1) <> "0" Then
                NotAllZero = True
                Exit For
            End If
        Next

    End Function

    Private Sub ProcClosure_Click(ByVal sender As System.Object, _
                ByVal e As System.EventArgs)

    End Sub

End Class
