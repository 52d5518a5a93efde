' Stand-in host plumbing (not part of the real product), written for this project: the lines the host's LIST
' prints under an entity that shows a block - a block reference, or a plant support through its symbol: the
' block's XData, then each entity of the block with its extents where the entity puts it in the drawing
' (and a text's string).

Imports System.Globalization
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace AcadStandIn

    Public NotInheritable Class HostListBlock

        Private Sub New()
        End Sub

        ''' <summary>Lines under the entity's LIST line (none when it shows no block).</summary>
        Public Shared Function Lines(e As Entity) As List(Of String)
            Dim out As New List(Of String)
            Dim btr As BlockTableRecord = Nothing
            Dim toWorld As Matrix3d
            If TypeOf e Is BlockReference Then
                Dim br As BlockReference = DirectCast(e, BlockReference)
                btr = TryCast(br.BlockTableRecord.Target, BlockTableRecord)
                If btr IsNot Nothing Then toWorld = br.BlockTransform * Matrix3d.Displacement(-btr.Origin.GetAsVector())
            ElseIf TypeOf e Is Autodesk.ProcessPower.PnP3dObjects.Support Then
                Dim s As Autodesk.ProcessPower.PnP3dObjects.Support = DirectCast(e, Autodesk.ProcessPower.PnP3dObjects.Support)
                btr = TryCast(s.SymbolId.Target, BlockTableRecord)
                toWorld = s.SymbolTransform
            End If
            If btr Is Nothing OrElse btr.IsErased Then Return out
            If btr.XData IsNot Nothing Then out.Add("  block xdata: " & String.Join(" ", btr.XData.AsArray().Select(Function(tv) tv.TypeCode & ":" & Value(tv.Value))))
            For Each part As Entity In btr.Entities
                Dim s As String = "  in block: " & part.GetType().Name & " layer=" & part.Layer
                If TypeOf part Is BlockReference Then s &= " block=" & DirectCast(part, BlockReference).Name
                If TypeOf part Is DBText Then s &= " text=" & DirectCast(part, DBText).TextString
                Try
                    Dim ext As Extents3d = part.ExtentsUnder(toWorld)
                    s &= " extents=" & Value(ext.MinPoint) & "-" & Value(ext.MaxPoint)
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    s &= " extents=none"
                End Try
                out.Add(s)
            Next
            Return out
        End Function

        Private Shared Function Value(v As Object) As String
            If TypeOf v Is Point3d Then
                Dim p As Point3d = DirectCast(v, Point3d)
                Return "(" & String.Join(",", {p.X, p.Y, p.Z}.Select(Function(d) Math.Round(d, 4).ToString(CultureInfo.InvariantCulture))) & ")"
            End If
            Return Convert.ToString(v, CultureInfo.InvariantCulture)
        End Function

    End Class

End Namespace
