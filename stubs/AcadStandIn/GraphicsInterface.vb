' Stand-in for the AutoCAD .NET API (not the real product), written for this project:
' Autodesk.AutoCAD.GraphicsInterface - drawables and the jig drawing surface (no renderer: draws are recorded).

Namespace Autodesk.AutoCAD.GraphicsInterface

    ''' <summary>Base of everything that can be drawn (DBObject inherits it).</summary>
    Partial Public MustInherit Class Drawable
        Inherits Runtime.RXObject
    End Class

    ''' <summary>Passed to DrawJig.WorldDraw; the host creates one per redraw and reads Geometry.Drawn.</summary>
    Partial Public Class WorldDraw
        Inherits Runtime.RXObject

        Private ReadOnly m_geometry As New WorldGeometry

        Public ReadOnly Property Geometry As WorldGeometry
            Get
                Return m_geometry
            End Get
        End Property
    End Class

    Partial Public Class WorldGeometry
        Inherits Runtime.RXObject

        ''' <summary>Everything drawn since this object was made, in order.</summary>
        Public ReadOnly Property Drawn As New List(Of Drawable)

        Public Function Draw(value As Drawable) As Boolean
            Drawn.Add(value)
            Return True
        End Function
    End Class

    Partial Public Class TransientManager
        Inherits Runtime.RXObject

        Private Shared ReadOnly s_current As New TransientManager

        Public Shared ReadOnly Property CurrentTransientManager As TransientManager
            Get
                Return s_current
            End Get
        End Property

        ''' <summary>Nothing is displayed, so there is nothing to erase.</summary>
        Public Function EraseTransient(value As Drawable, viewportNumbers As Geometry.IntegerCollection) As Boolean
            Return True
        End Function
    End Class

End Namespace
