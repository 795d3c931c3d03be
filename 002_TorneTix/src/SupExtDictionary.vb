Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Helpers for dictionaries (of the framework and of the drawing). Called as
''' SupExtDictionary.Member; the forms called unqualified are in SupExtensions.
''' </summary>
Public NotInheritable Class SupExtDictionary

    Private Sub New()
    End Sub

    ''' <summary>The keys as an array, in the dictionary's order.</summary>
    Public Shared Function KeyArray(Of TVal)(ByVal UseDic As IDictionary(Of String, TVal)) As String()
        Return UseDic.Keys.ToArray
    End Function

    ''' <summary>The keys as a list, in the dictionary's order.</summary>
    Public Shared Function KeyList(Of TVal)(ByVal UseDic As IDictionary(Of String, TVal)) As List(Of String)
        Return UseDic.Keys.ToList
    End Function

    ''' <summary>The values as a list, in the dictionary's order.</summary>
    Public Shared Function ToList(Of TKey, TVal)(ByVal UseDic As IDictionary(Of TKey, TVal)) As List(Of TVal)
        Return UseDic.Values.ToList
    End Function

    ''' <summary>Gives the entry OldKey the key NewKey (when NewKey is not taken), keeping its value.</summary>
    Public Shared Sub Rename(Of TVal)(ByVal UseDic As IDictionary(Of String, TVal), ByVal OldKey As String, ByVal NewKey As String)
        If Not UseDic.ContainsKey(OldKey) OrElse UseDic.ContainsKey(NewKey) Then Exit Sub
        Dim UseVal As TVal = UseDic(OldKey)
        UseDic.Remove(OldKey)
        UseDic.Add(NewKey, UseVal)
    End Sub

    ''' <summary>Gives the drawing dictionary's entry OldKey the key NewKey (when NewKey is not taken).</summary>
    Public Shared Sub Rename(ByVal UseDic As DBDictionary, ByVal OldKey As String, ByVal NewKey As String)
        If Not UseDic.Contains(OldKey) OrElse UseDic.Contains(NewKey) Then Exit Sub
        If Not UseDic.IsWriteEnabled Then UseDic.UpgradeOpen()
        UseDic.SetName(OldKey, NewKey)
    End Sub

    ''' <summary>The entries copied into a new Dictionary, in the dictionary's order.</summary>
    Public Shared Function ToDictionary(Of TKey, TVal)(ByVal UseDic As IDictionary(Of TKey, TVal)) As Dictionary(Of TKey, TVal)
        Dim RetDic As New Dictionary(Of TKey, TVal)
        For Each UsePar As KeyValuePair(Of TKey, TVal) In UseDic
            RetDic.Add(UsePar.Key, UsePar.Value)
        Next
        Return RetDic
    End Function

    ''' <summary>The value under the key, or the default when the key is missing (or Nothing).</summary>
    Public Shared Function TryGetValue(Of TVal)(ByVal UseDic As IDictionary(Of String, TVal), ByVal UseKey As String, ByVal DefVal As TVal) As TVal
        Dim RetVal As TVal = Nothing
        If UseDic Is Nothing OrElse UseKey Is Nothing OrElse Not UseDic.TryGetValue(UseKey, RetVal) Then Return DefVal
        Return RetVal
    End Function

    ''' <summary>Adds the entry when the key is not there yet; a value already held is kept.</summary>
    Public Shared Sub TrySetValue(Of TVal)(ByVal UseDic As IDictionary(Of String, TVal), ByVal UseKey As String, ByVal NewVal As TVal)
        If UseDic Is Nothing OrElse UseKey Is Nothing OrElse UseDic.ContainsKey(UseKey) Then Exit Sub
        UseDic.Add(UseKey, NewVal)
    End Sub

    ''' <summary>Swaps keys and values in place (a value met twice keeps its first key).</summary>
    Public Shared Sub SwapColumns(ByVal UseDic As IDictionary(Of String, String))
        Dim OldLst As List(Of KeyValuePair(Of String, String)) = UseDic.ToList
        UseDic.Clear()
        For Each OldPar As KeyValuePair(Of String, String) In OldLst
            If Not UseDic.ContainsKey(OldPar.Value) Then UseDic.Add(OldPar.Value, OldPar.Key)
        Next
    End Sub

End Class
