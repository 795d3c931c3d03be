Partial Module AppSupport

    ''' <summary>
    ''' Registry application key under which the settings are kept (the same key the forms write
    ''' with, AppKey).
    ''' </summary>
    Public Const AppRegPth As String = AppKey

    ''' <summary>
    ''' Product name put in front of dialog titles.
    ''' </summary>
    Public Const AppVerNam As String = "MapWorks"

    ''' <summary>
    ''' True while a debugger runs the add-in; dialog titles then go without the product name, as
    ''' the forms that test Debugger.IsAttached do.
    ''' </summary>
    Public ReadOnly Property AppTestMode As Boolean
        Get
            Return Debugger.IsAttached
        End Get
    End Property

    ''' <summary>
    ''' Reports an exception a tool caught: on the command line and in a message box.
    ''' </summary>
    Public Sub ShoAppException(ByVal ExcObj As System.Exception)
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error: " & ExcObj.Message, True)
        MsgBox(ExcObj.Message & vbCrLf & vbCrLf & ExcObj.GetType.Name, MsgBoxStyle.Critical, AppVerNam)
    End Sub

End Module
