' Computes the straight-line distance between two TypeDefs.Vector points by squaring each axis
' difference, summing the squares and passing the sum to Math.nmWurzel.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput


Module CalcFuncs3D

    Public Function XYZDistance(ByVal Point1 As TypeDefs.Vector, ByVal Point2 As TypeDefs.Vector) As Double

        Dim distanceSquaredX As Double = System.Math.Pow((Point1.x - Point2.x), 2)
        Dim distanceSquaredy As Double = System.Math.Pow((Point1.y - Point2.y), 2)
        Dim distanceSquaredz As Double = System.Math.Pow((Point1.z - Point2.z), 2)

        ' Points (0,0,0) and (1,2,2) give a sum of 1+4+4 = 9 here.
        XYZDistance = Math.nmWurzel(distanceSquaredX + distanceSquaredy + distanceSquaredz)

    End Function


End Module
