Imports System.ComponentModel

''' <summary>
''' Drop-down for the legal description writer's raw file Output setting (LegSetClass.RawStr), in
''' the pattern of DesCasCls. The entries are those of ParLegWriter's RawLst, whose index is the
''' RawOpt value (0 nothing, 1 clipboard, 2 .RW5 file).
''' </summary>
Friend Class RawOptCls
    Inherits StringConverter

    Private _RawOptArr As String() = New String() {"Nothing", "Clipboard", "Save File"}

    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        Return New TypeConverter.StandardValuesCollection(_RawOptArr)
    End Function

    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class
