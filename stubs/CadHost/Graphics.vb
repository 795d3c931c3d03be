' Host stand-in: Autodesk.AutoCAD.GraphicsInterface and the overrules - what only draws on screen.
' The calls are accepted and draw nothing: the stand-in has no screen.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.GraphicsInterface

    ''' <summary>The traits (colour and the like) of what is drawn next.</summary>
    Public Class SubEntityTraits
        Public Property Color As Short
    End Class

    ''' <summary>Drawing in world coordinates; accepted and not shown.</summary>
    Public Class WorldGeometry
        Public Function WorldLine(startPoint As Point3d, endPoint As Point3d) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>The context a drawable draws itself in.</summary>
    Public Class WorldDraw
        Public ReadOnly Property Geometry As New WorldGeometry()
        Public ReadOnly Property SubEntityTraits As New SubEntityTraits()
    End Class

    ''' <summary>An overrule of how objects draw themselves.</summary>
    Public MustInherit Class DrawableOverrule
        Inherits Overrule
    End Class

End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>An overrule of the object snap points of objects.</summary>
    Public MustInherit Class OsnapOverrule
        Inherits Overrule
    End Class

End Namespace
