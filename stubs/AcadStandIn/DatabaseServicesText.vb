' Stand-in for the AutoCAD .NET API (not the real product), written for this project:
' Autodesk.AutoCAD.DatabaseServices.DBText, a single-line text. There are no fonts: the text takes a cell
' of Height x Height per character from Position along its baseline, and that box is its extents.

Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    Partial Public Class DBText
        Inherits Entity

        ' Unit baseline and up directions; TransformBy turns them and scales Height with the up direction.
        Private m_along As Vector3d = Vector3d.XAxis
        Private m_up As Vector3d = Vector3d.YAxis

        Public Sub New()
        End Sub

        Public Property Position As Point3d = Point3d.Origin
        Public Property Height As Double
        Public Property TextString As String = ""

        Protected Friend Overrides Function SamplePoints() As IEnumerable(Of Point3d)
            Dim w As Vector3d = m_along * (Height * System.Math.Max(1, TextString.Length))
            Dim h As Vector3d = m_up * Height
            Return New Point3d() {Position, Position + w, Position + h, Position + w + h}
        End Function

        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim a As Vector3d = m_along.TransformBy(transform), u As Vector3d = m_up.TransformBy(transform)
            Height *= u.Length
            m_along = a.GetNormal()
            m_up = u.GetNormal()
            Position = Position.TransformBy(transform)
        End Sub
    End Class

End Namespace
