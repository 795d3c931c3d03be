' Host stand-in: Autodesk.AutoCAD.Interop - the application's late-bound (COM style) object, as far
' as the plug-in reaches it: its menu groups.
Imports System.IO

Namespace Autodesk.AutoCAD.Interop

    Public Class AcadApplication
        Public ReadOnly Property MenuGroups As New AcadMenuGroups()
    End Class

    ''' <summary>The loaded menu groups; loading a menu file adds a group named after it.</summary>
    Public Class AcadMenuGroups
        Implements IEnumerable

        Private ReadOnly Groups As New List(Of AcadMenuGroup) From {New AcadMenuGroup("ACAD", "acad.cuix")}

        Public Function Load(menuFileName As String, Optional baseMenu As Object = Nothing) As AcadMenuGroup
            Dim Group As New AcadMenuGroup(Path.GetFileNameWithoutExtension(menuFileName.Replace("\"c, "/"c)), menuFileName) With {.Owner = Groups}
            Groups.Add(Group)
            Return Group
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Groups.GetEnumerator()
        End Function
    End Class

    Public Class AcadMenuGroup
        Friend Sub New(name As String, menuFileName As String)
            Me.Name = name
            Me.MenuFileName = menuFileName
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property MenuFileName As String
        Friend Owner As List(Of AcadMenuGroup)

        ''' <summary>The group's pull-down menus: the menu file's contents are not read here, so none.</summary>
        Public ReadOnly Property Menus As New List(Of Object)

        ''' <summary>Unloads the group: it leaves the loaded menu groups.</summary>
        Public Sub Unload()
            If Owner IsNot Nothing Then Owner.Remove(Me)
        End Sub
    End Class

End Namespace
