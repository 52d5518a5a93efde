''' <summary>
''' Builds the solid for part item 18 from dimensions looked up by article number. Li18 extrudes a
''' ten-point profile that is symmetric in Y, unites the solid from Lasche on top of it, then adds
''' cylinders down the Z axis to −LiEMass and below, and bores the lowest one. Lasche makes a plate
''' whose straight sides run tangent to a circle of radius R at the origin, with Gamma supplying the
''' tangent angle. Each temporary solid is disposed right after it is merged, and the returned solid
''' is left to the caller.
''' </summary>
Module LiType18
    '####################################################################################################
    ' Evaluation of structure of partitem 18
    ' Insert partitem 18
    Public Function Li18(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim ptPlaSur(10) As TypeDefs.Vector
        Dim solsur1, solSurLa As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim typ18Dims As TypeStructs.TYPE18 = DimDataDb.LiDB_GetType18(strLiArtikel)

        ' Profile points k and 9−k mirror each other in Y, so the section is symmetric about Y=0.
        ' Point 2 is set before point 1 because point 1 is derived from it. The top edge lies at
        ' Z=−W1 and the lowest edge, points 4 and 5, at Z=−W1−h.
        ptPlaSur(0).X = -typ18Dims.B_G / 2
        ptPlaSur(0).Y = -typ18Dims.L / 2
        ptPlaSur(0).Z = -typ18Dims.W1
        ptPlaSur(2) = ptPlaSur(0)                                      '  0 0
        ptPlaSur(2).Y = -typ18Dims.A / 2
        ptPlaSur(2).Z = ptPlaSur(0).Z - typ18Dims.O
        ptPlaSur(1) = ptPlaSur(2)                                      '  0 1
        ptPlaSur(1).Y = ptPlaSur(2).Y + typ18Dims.GRADE
        ptPlaSur(3) = ptPlaSur(2)
        ptPlaSur(3).Z = ptPlaSur(2).Z - typ18Dims.k1
        ptPlaSur(4) = ptPlaSur(3)
        ptPlaSur(4).Y = -typ18Dims.x / 2
        ptPlaSur(4).Z = ptPlaSur(0).Z - typ18Dims.h
        ptPlaSur(5) = ptPlaSur(4)
        ptPlaSur(5).Y = ptPlaSur(4).Y + typ18Dims.x
        ptPlaSur(6) = ptPlaSur(3)
        ptPlaSur(6).Y = ptPlaSur(3).Y + typ18Dims.A
        ptPlaSur(7) = ptPlaSur(2)                                      '  0 1
        ptPlaSur(7).Y = ptPlaSur(2).Y + typ18Dims.A
        ptPlaSur(8) = ptPlaSur(7)                                      '  0 0
        ptPlaSur(8).Y = ptPlaSur(7).Y - typ18Dims.GRADE
        ptPlaSur(9) = ptPlaSur(0)
        ptPlaSur(9).Y = ptPlaSur(0).Y + typ18Dims.L

        solsur1 = CType(PlaSurProj(10, ptPlaSur, typ18Dims.B_G), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        ' Lasche is called with E=W1, so its base edge at Z=−W1 lies on the top edge of the
        ' profile and the two solids touch when united.
        solSurLa = Lasche(typ18Dims.la_B, typ18Dims.W1, typ18Dims.R, typ18Dims.s, typ18Dims.d3)
        solsur1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solSurLa)
        solSurLa.Dispose()

        ' Schrumpfdeckelaushebund
        ptPlaSur(0).X = 0
        ptPlaSur(0).Y = 0
        ' This cylinder starts at the profile bottom, Z=−W1−h, and runs to −LiEMass, so its length
        ' follows the shared LiEMass value at call time.
        ptPlaSur(0).Z = -typ18Dims.W1 - typ18Dims.h
        ptPlaSur(1) = ptPlaSur(0)
        ptPlaSur(1).Z = -LiEMass
        solSurLa = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), typ18Dims.smp_B2), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        solsur1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solSurLa)
        solSurLa.Dispose()

        ' Ausschnitt für Rohr
        ptPlaSur(0).X = 0
        ptPlaSur(0).Y = 0
        ptPlaSur(0).Z = -LiEMass
        ptPlaSur(1) = ptPlaSur(0)
        ptPlaSur(1).Z = -LiEMass - typ18Dims.X1
        ' 2·sm_SW/√3 is the corner-to-corner width of a regular hexagon whose flat-to-flat width
        ' is sm_SW; for sm_SW=17 it is about 19.63.
        solSurLa = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), 2 * typ18Dims.sm_SW / System.Math.Sqrt(3)), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        solsur1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solSurLa)
        solSurLa.Dispose()

        ' The d2 bore covers the same Z range as the cylinder just united. It has to be subtracted
        ' after that union, or the union would fill it again.
        solSurLa = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), typ18Dims.d2), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        solsur1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolSubtract, solSurLa)
        solSurLa.Dispose()
        Return solsur1
    End Function

    '####################################################################################################
    '   path = Pfad in der Form: Gerade , Kreisbogen ,Gerade
    '          Nur der Anfangspunkt der Geraden und der Endpunkt sind identisch mit dem des Kreisferibogens
    ' W: Breite
    Function Lasche(ByVal C As Double, _
                    ByVal E As Double, _
                    ByVal R As Double, _
                    ByVal s As Double, _
                    ByVal d As Double) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim Gam As Double
        Dim ptPlaSur(5) As TypeDefs.Vector
        Dim solsur1, solSurLa As Autodesk.AutoCAD.DatabaseServices.Solid3d

        ' Breite und Dicke aus Umfang bestimmmen
        Gam = Gamma(R, C / 2, E)

        ' Points 0 and 3 are the base corners at X=±C/2, Z=−E. Points 1 and 2 are the tangent
        ' points at X=∓R·cosγ, Z=R·sinγ, so the outline is symmetric in X and meets the circle
        ' added below without a step.
        ptPlaSur(0).X = -C / 2
        ptPlaSur(0).Y = -s / 2
        ptPlaSur(0).Z = -E
        ptPlaSur(1) = ptPlaSur(0)
        ptPlaSur(1).X = -R * System.Math.Cos(Gam)
        ptPlaSur(1).Z = R * System.Math.Sin(Gam)
        ptPlaSur(2) = ptPlaSur(1)
        ptPlaSur(2).X = -ptPlaSur(2).X
        ptPlaSur(3) = ptPlaSur(0)                                      '  0 0
        ptPlaSur(3).X = -ptPlaSur(3).X

        solsur1 = CType(PlaSurProj(4, ptPlaSur, s), Autodesk.AutoCAD.DatabaseServices.Solid3d)                              ' durch walzen

        ' Ausschnitt R
        ptPlaSur(0).X = 0
        ptPlaSur(0).Y = -s / 2
        ptPlaSur(0).Z = 0
        ptPlaSur(1) = ptPlaSur(0)
        ptPlaSur(1).Y = -ptPlaSur(1).Y
        solSurLa = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), 2 * R), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        solsur1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solSurLa)
        solSurLa.Dispose()

        ' Bolzenloch
        If d > 0 Then
            solSurLa = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), d), Autodesk.AutoCAD.DatabaseServices.Solid3d)
            solsur1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolSubtract, solSurLa)
            solSurLa.Dispose()
        End If
        Return solsur1
    End Function

    '####################################################################################################
    '   Berechnung der Richtung (bzw. des Tangentialen Punktes (x,y) an einem Kreis) eines Tangentialpunktes
    '   Ergebnis: Winkel im Bogenmaß
    '
    Function Gamma(ByVal R As Double, ByVal x As Double, ByVal y As Double) As Double
        Dim phi, alpha, dist As Double

        ' Math.Acos returns NaN when √(x²+y²) < R, i.e. when the point lies inside the circle.
        ' Example: R=10, x=10, y=20 gives φ=atan(0.5) and α=acos(1/√5)=atan(2), so γ=0. The
        ' tangent point is then (−10, 0), which makes the sides vertical.
        phi = System.Math.Atan2(x, y)
        dist = System.Math.Sqrt((x ^ 2 + y ^ 2))
        alpha = System.Math.Acos(R / dist)

        Gamma = phi + alpha - System.Math.PI / 2
    End Function

    ' Umrechnung von Radianten in Degree
    Function Degree(ByVal rad As Double) As Double
        Degree = rad * _180overPi
    End Function

End Module
