' Builds a clamp body as one 3D solid from the record that LiDB_GetType56 returns for the article.
' The parts are a revolved pipe section, two inner shell halves, eight S steel tabs, four screw
' cylinders and an outer clamp plate. Each part is created around the origin, united into the
' first solid and then disposed. Vertical placement runs through the shared LiEMass value, which
' is computed or negated at the start and negated again before the final move. The finished solid
' is tagged with extended data that records that final LiEMass.
Imports Autodesk.AutoCAD.DatabaseServices
Imports DRALAVIK.Velvavex4Plant3D.GlobalDbVar
Imports DRALAVIK.Velvavex4Plant3D.GlobalVars
Imports DRALAVIK.Velvavex4Plant3D.TransformObjFuncs
Imports DRALAVIK.Velvavex4Plant3D.xDataFuncs
Imports DRALAVIK.Velvavex4Plant3D.TypeDefs
Imports DRALAVIK.Velvavex4Plant3D.Draw2dFuncs
Imports DRALAVIK.Velvavex4Plant3D.Draw3Dobjects
Imports DRALAVIK.Velvavex4Plant3D.TypeStructs

Module LiType56
    '*****Rohr- oder Stielschelle oval mit Gewindestange***
    Public Function Li56(ByVal strLiArtikel As String) As Solid3d
        '***************************************
        Dim LiObj(15) As Vector
        Dim New3DSolid As Solid3d = Nothing
        Dim New3DSolid_2 As Solid3d = Nothing
        Dim New3DSolid_3 As Solid3d = Nothing
        Dim pntOfRevolution As Vector
        Dim Bisrechts As Vector
        Dim LiD2 As Double
        Dim typ56 As TYPE56
        Dim i As Integer
        Dim k As Integer
        Dim a As Integer

        typ56 = DimDataDb.LiDB_GetType56(strLiArtikel)

        'Rohrdurchmesser übernehmen und den Befestigungsmaß neu berechnen, da RUKO
        'Rohrdurchmesser hier alle Typen haben ist LiRohrDM nicht als Attr. verfügbar und der DB Wert wird übernommen
        If insertPartManual = True Then
            ' In manual insertion the pipe diameter comes from the clamp number, and the offset
            ' becomes half of d plus 50; for example, d = 200 gives LiEMass = 150. That value is
            ' positive, so the later Math.Abs calls leave it unchanged.
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
            LiEMass = typ56.d / 2 + 50
        Else
            LiEMass = -LiEMass
        End If


        'Grundkörper (Rundstahl):
        LiObj(0).x = 0
        LiObj(0).y = 0
        LiObj(0).z = 0
        ' This is an eight-point closed profile with z as the radius. The full length is c + 150,
        ' and the 25-long end steps reach radius (d + LiRohrDM)/4. The middle stretch from x =
        ' -c/2 - 50 to c/2 + 50 reaches radius d/2 - s.
        LiObj(0).x = -typ56.c / 2 - 75
        LiObj(0).y = 0
        LiObj(0).z = LiRohrDM / 2

        LiObj(1) = LiObj(0)
        LiObj(1).x = LiObj(1).x + typ56.c + 150
        LiObj(2) = LiObj(1)
        LiObj(2).z += (typ56.d - LiRohrDM) / 4
        LiObj(3) = LiObj(2)
        LiObj(3).x -= 25
        LiObj(4) = LiObj(3)
        LiObj(4).z = typ56.d / 2 - typ56.s
        LiObj(5) = LiObj(4)
        LiObj(5).x -= typ56.c + 100
        LiObj(6) = LiObj(5)
        LiObj(6).z = LiObj(3).z
        LiObj(7) = LiObj(0)
        LiObj(7).z = LiObj(6).z

        'Vektoren definieren, um Rohr zu erstellen:
        pntOfRevolution.x = 0
        pntOfRevolution.y = 0
        pntOfRevolution.z = 0
        ' The axis point is the origin and the axis direction is +X, so each revolved profile
        ' below turns around the X axis.
        Bisrechts.x = 100
        Bisrechts.y = 0
        Bisrechts.z = 0

        'Erwzeugung des Rundstahls (Rohr) durch Rotation um 360 Grad:
        New3DSolid = PlaSurRevolve(8, LiObj, pntOfRevolution, Bisrechts, 2 * Math.PI)

        'Rohr an Position 50 mm über Nullpunkt verschieben (Berechnung der Rohrposition durch ein Ellipsenrand und eine Gerade entlang des Rohres):
        MoveObject(New3DSolid, 0, 0, LiEMass)

        'Maße für die Konturen berechnen (Winkel):
        LiD2 = Math.Asin(typ56.s / (typ56.d / 2))

        '***************************************
        LiObj(0).x = -typ56.c / 2
        LiObj(0).y = -typ56.d / 2
        ' Since (d/2)·sin(asin(2s/d)) = s, this start height equals s exactly. Points 2 and 3 then
        ' offset the edge by length s at angle LiD2, giving a band of length c.
        LiObj(0).z = (typ56.d / 2) * Math.Sin(LiD2)

        LiObj(1) = LiObj(0)
        LiObj(1).x += typ56.c
        LiObj(2) = LiObj(1)
        LiObj(2).y = LiObj(2).y + typ56.s * Math.Cos(LiD2)
        LiObj(2).z = LiObj(2).z - typ56.s * Math.Sin(LiD2)
        LiObj(3) = LiObj(2)
        LiObj(3).x = LiObj(3).x - typ56.c

        'Schelle (innen) erstellen und an Position oberen Punkt von Rohr bewegen:
        New3DSolid_2 = PlaSurRevolve(4, LiObj, pntOfRevolution, Bisrechts, Math.PI - 2 * LiD2)

        ' The copy is taken before the lift. It can therefore be turned by π about X while still
        ' unshifted, and then lifted by the same LiEMass to form the opposite half shell.
        New3DSolid_3 = CType(New3DSolid_2.Clone, Solid3d)

        'Schelle (innen) an Position oberen Punkt von Rohr bewegen:
        MoveObject(New3DSolid_2, 0, 0, LiEMass)

        New3DSolid.BooleanOperation(BooleanOperationType.BoolUnite, New3DSolid_2)           'Body vereinigen
        ' Every temporary solid in this function is disposed right after it has been united into
        ' New3DSolid.
        New3DSolid_2.Dispose()

        'Positionierung des Körpers durch Drehung um die Drehachse X
        RotateObjectAboutX(New3DSolid_3, Math.PI)

        MoveObject(New3DSolid_3, 0, 0, LiEMass)

        'S Körper vereinigen
        New3DSolid.BooleanOperation(BooleanOperationType.BoolUnite, New3DSolid_3)
        New3DSolid_3.Dispose()

        'S Stahl erstellen
        For i = 0 To 1
            For k = 0 To 1
                For a = 0 To 1
                    LiObj(0).x = (posneg(i)) * (-typ56.c / 2 + 20)
                    LiObj(0).y = (posneg(k)) * (-typ56.d / 2)
                    LiObj(0).z = Math.Abs(LiEMass) - posneg(a) * (1.5 * typ56.s)

                    LiObj(1) = LiObj(0)
                    LiObj(1).x += (posneg(i)) * 30
                    LiObj(2) = LiObj(1)
                    LiObj(2).y -= (posneg(k)) * 30
                    LiObj(3) = LiObj(2)
                    LiObj(3).x -= (posneg(i)) * 30
                    LiObj(4) = LiObj(0)
                    LiObj(4).z -= posneg((a)) * typ56.s

                    New3DSolid_2 = PlaSurProj(4, LiObj, LiObj(4).z - LiObj(0).z)
                    New3DSolid.BooleanOperation(BooleanOperationType.BoolUnite, New3DSolid_2)
                    New3DSolid_2.Dispose()
                Next a

                'S Schraube erstellen
                LiObj(0).x = (posneg(i)) * (-typ56.c / 2 + 35)
                LiObj(0).y = (posneg(k)) * (-typ56.d / 2 - 15)
                LiObj(0).z = Math.Abs(LiEMass) - 3.5 * typ56.s


                LiObj(1).x = (posneg(i)) * (-typ56.c / 2 + 35)
                LiObj(1).y = (posneg(k)) * (-typ56.d / 2 - 15)
                LiObj(1).z = Math.Abs(LiEMass) + 3.5 * typ56.s

                New3DSolid_2 = PlaZyl(LiObj(0), LiObj(1), 10)

                'S Körper vereinigen
                New3DSolid.BooleanOperation(BooleanOperationType.BoolUnite, New3DSolid_2)
                New3DSolid_2.Dispose()
            Next k
        Next i

        'Schelle (außen) erstellen:
        If typ56.d <= 165 Then
            LiObj(0).x = -typ56.c / 2 - 10
            LiObj(0).y = -typ56.B / 2
            LiObj(0).z = 0
            LiObj(1) = LiObj(0)
            LiObj(1).y += typ56.B
            LiObj(2) = LiObj(1)
            LiObj(2).z += typ56.s
            LiObj(3) = LiObj(2)
            LiObj(3).y = typ56.s / 2
            LiObj(4) = LiObj(3)
            LiObj(4).z = Math.Abs(LiEMass) - typ56.d / 2
            LiObj(5) = LiObj(4)
            LiObj(5).y -= typ56.s
            LiObj(6) = LiObj(5)
            LiObj(6).z = LiObj(0).z + typ56.s
            LiObj(7) = LiObj(0)
            LiObj(7).z += typ56.s
            LiObj(8) = LiObj(0)
            LiObj(8).x = LiObj(8).x + typ56.c + 20

            New3DSolid_2 = PlaSurProj(8, LiObj, LiObj(8).x - LiObj(0).x)
            New3DSolid.BooleanOperation(BooleanOperationType.BoolUnite, New3DSolid_2)
            New3DSolid_2.Dispose()
        Else
            ' Above 165 the legs follow the pipe circle instead. pi1 and pi2 are the angles at
            ' which the outer face (y = B/2) and the inner face (y = B/2 - s) meet a circle of
            ' diameter d, so their tops lie at |LiEMass| - (d/2)·cos. For example, d = 200 and B =
            ' 100 give pi1 = π/6 and a top at |LiEMass| - 86.6. The profile is extruded c - 20.
            Dim pi1 As Double = Math.Asin(typ56.B / typ56.d)
            Dim pi2 As Double = Math.Asin((typ56.B - 2 * typ56.s) / typ56.d)

            LiObj(0).x = -typ56.c / 2 + 10
            LiObj(0).y = -typ56.B / 2
            LiObj(0).z = 0
            LiObj(1) = LiObj(0)
            LiObj(1).y += typ56.B
            LiObj(2) = LiObj(1)
            LiObj(2).z = Math.Abs(LiEMass) - typ56.d / 2 * Math.Cos(pi1)
            LiObj(3) = LiObj(2)
            LiObj(3).y -= typ56.s
            LiObj(3).z = Math.Abs(LiEMass) - typ56.d / 2 * Math.Cos(pi2)
            LiObj(4) = LiObj(3)
            LiObj(4).z = LiObj(0).z + typ56.s
            LiObj(5) = LiObj(4)
            LiObj(5).y = -typ56.B / 2 + typ56.s
            LiObj(6) = LiObj(5)
            LiObj(6).z = LiObj(3).z
            LiObj(7) = LiObj(0)
            LiObj(7).z = LiObj(2).z
            LiObj(8) = LiObj(0)
            LiObj(8).x = LiObj(8).x + typ56.c - 20

            New3DSolid_2 = PlaSurProj(8, LiObj, LiObj(8).x - LiObj(0).x)

            'S Körper vereinigen
            New3DSolid.BooleanOperation(BooleanOperationType.BoolUnite, New3DSolid_2)
            New3DSolid_2.Dispose()
        End If

        'Berechnung der Positivteilposition:
        LiEMass = -LiEMass

        'Positivteilposition berechnen:
        MoveObject(New3DSolid, 0, 0, LiEMass)

        ' The extended data stores the final, negated LiEMass, and the other three slots get
        ' -99999.
        xDataFuncs.AddXdataToLISEGApart(New3DSolid, strLiArtikel, LiEMass, -99999, -99999)

        Return New3DSolid

    End Function

End Module
