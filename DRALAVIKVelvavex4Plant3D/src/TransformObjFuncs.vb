Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Moves and turns an entity in place. Turns are about the world axes through the origin, and
''' angles are in radians.
''' </summary>
Module TransformObjFuncs

    Public Sub MoveObject(ByVal ent As Entity, ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        ent.TransformBy(Matrix3d.Displacement(New Vector3d(dx, dy, dz)))
    End Sub

    ''' <summary>
    ''' A positive angle turns X toward Y.
    ''' </summary>
    Public Sub RotateObjectAboutZ(ByVal ent As Entity, ByVal angle As Double)
        ent.TransformBy(Matrix3d.Rotation(angle, Vector3d.ZAxis, Point3d.Origin))
    End Sub

    ''' <summary>
    ''' A positive angle turns Y toward Z; with PI the part is flipped upside down.
    ''' </summary>
    Public Sub RotateObjectAboutX(ByVal ent As Entity, ByVal angle As Double)
        ent.TransformBy(Matrix3d.Rotation(angle, Vector3d.XAxis, Point3d.Origin))
    End Sub

End Module
