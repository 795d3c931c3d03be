''' <summary>
''' Application wide names: APPNAME heads the command help titles.
''' </summary>
Public Module MapSystem
    Public Const APPNAME As String = "MapWorks "
End Module
