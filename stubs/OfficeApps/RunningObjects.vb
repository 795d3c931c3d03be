' Stand-in for Visual Basic's GetObject, which Mono's runtime lacks: it attaches to a running stand-in COM server by
' its ProgId. It stands in the plug-in's namespace, so the plug-in's GetObject(, "Excel.Application") reaches it.
Namespace Global.TorneTix

  Public Module RunningObjects

    ''' <summary>The running server of the class named: the stand-ins share one state a class, so a new instance is it.</summary>
    Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
      Return CreateObject([Class])
    End Function

  End Module

End Namespace
