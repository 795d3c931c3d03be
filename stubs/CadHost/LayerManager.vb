' Host stand-in: Autodesk.AutoCAD.LayerManager - the drawing's layer filters and layer groups
' (a layer group is a filter that lists its layers by id).
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.AutoCAD.LayerManager

    Public Class LayerFilter
        Public Property Name As String = ""
        Public ReadOnly Property NestedFilters As New LayerFilterCollection()
        ''' <summary>True for a layer group, which holds its layers by id.</summary>
        Public Overridable ReadOnly Property IsIdFilter As Boolean
            Get
                Return False
            End Get
        End Property
    End Class

    Public Class LayerGroup
        Inherits LayerFilter
        Public ReadOnly Property LayerIds As New ObjectIdCollection()
        Public Overrides ReadOnly Property IsIdFilter As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    Public Class LayerFilterCollection
        Inherits System.Collections.ObjectModel.Collection(Of LayerFilter)
    End Class

    ''' <summary>A drawing's layer filters under their root ("All").</summary>
    Public Class LayerFilterTree
        Public Sub New()
            Root = New LayerFilter With {.Name = "All"}
        End Sub
        Public Sub New(root As LayerFilter, current As LayerFilter)
            Me.Root = root
            Me.Current = current
        End Sub
        Public ReadOnly Property Root As LayerFilter
        Public Property Current As LayerFilter
    End Class

End Namespace
