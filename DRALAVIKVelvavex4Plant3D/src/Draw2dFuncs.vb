' Builds AutoCAD line and arc entities from TypeDefs.Vector points by copying x, y and z into
' Point3d values. The entities come back without being added to any drawing database, so callers
' must append them to a block table record themselves.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices

Module Draw2dFuncs
    Public Function CreateLine(ByVal p1 As TypeDefs.Vector, ByVal p2 As TypeDefs.Vector, Optional ByVal AxisToExtrude As String = "X") As Entity
        Dim startPt As New Geometry.Point3d(p1.x, p1.y, p1.z)
        Dim endPt As New Geometry.Point3d(p2.x, p2.y, p2.z)
        Return New Line(startPt, endPt)
    End Function

    Public Function CreateArc(ByVal cp As TypeDefs.Vector, ByVal radius As Double, ByVal startAngle As Double, ByVal endAngle As Double, Optional ByVal NormalDirection As String = "X") As Entity
        Dim cn As Geometry.Vector3d
        ' Any value other than X, -X, Y or -Y falls through to the positive Z axis, so "-Z" gives
        ' +Z.
        If NormalDirection = "X" Then
            cn = Geometry.Vector3d.XAxis
        ElseIf NormalDirection = "-X" Then
            cn = New Geometry.Vector3d(-1, 0, 0)
        ElseIf NormalDirection = "Y" Then
            cn = Geometry.Vector3d.YAxis
        ElseIf NormalDirection = "-Y" Then
            cn = New Geometry.Vector3d(0, -1, 0)
        Else : cn = Geometry.Vector3d.ZAxis
        End If
        Dim dwgCenterPoint As New Geometry.Point3d(cp.x, cp.y, cp.z)
        ' Angles are in radians, measured counterclockwise about cn in the arc's plane; for
        ' example, 0 and Math.PI give a half circle.
        Return New Arc(dwgCenterPoint, cn, radius, startAngle, endAngle)
    End Function
End Module
