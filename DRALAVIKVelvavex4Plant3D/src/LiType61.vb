' Builds a foot clamp: first a cylinder along Z, then a cross cylinder and a side plate for each
' of two sides, and finally one cylinder of length g. All parts are united into one solid. The two
' sides come from one loop whose posneg(LiZ) factor sets their Y positions. typ77anz and typ77dis
' are set to 1 and 0, and extended data is written without LiEMass.
Imports Autodesk.AutoCAD.DatabaseServices
Imports DRALAVIK.Velvavex4Plant3D.GlobalDbVar
Imports DRALAVIK.Velvavex4Plant3D.GlobalVars
Imports DRALAVIK.Velvavex4Plant3D.TransformObjFuncs
Imports DRALAVIK.Velvavex4Plant3D.xDataFuncs
Imports DRALAVIK.Velvavex4Plant3D.TypeDefs
Imports DRALAVIK.Velvavex4Plant3D.Draw2dFuncs
Imports DRALAVIK.Velvavex4Plant3D.Draw3Dobjects
Imports DRALAVIK.Velvavex4Plant3D.TypeStructs

Module LiType61
    '*****Fußklemme*******************************
    Function Li61(ByVal strLiArtikel As String) As Solid3d
        '***************************************
        Dim LiObj(15) As Vector
        Dim Platte As Solid3d = Nothing
        Dim Platte_2 As Solid3d = Nothing
        Dim PlateDropZ As Double
        Dim LiZ As Integer
        Dim typ61 As TYPE61

        'Typ61 aus der AccessDB lesen:
        typ61 = DimDataDb.LiDB_GetType61(strLiArtikel)

        If insertPartManual = True Then
            LiEMass = typ61.e
        End If

        LiObj(0).x = 0
        LiObj(0).y = 0
        LiObj(0).z = -typ61.x
        LiObj(1) = LiObj(0)
        LiObj(1).z = -typ61.x + typ61.c

        'Rohr erstellen
        Platte = PlaZyl(LiObj(0), LiObj(1), typ61.a)

        ' PlateDropZ is the depth below the centre of a circle of diameter k at which a chord of
        ' length L1 ends, so the plate tops meet the cross cylinder's surface. L1 must not exceed
        ' k. For example, k = 40 and L1 = 24 give asin(0.6), a cosine of 0.8 and a drop of 16.
        PlateDropZ = ((typ61.k / 2) * Math.Cos(Math.Asin(typ61.L1 / typ61.k)))
        For LiZ = 0 To 1
            LiObj(0).x = 0
            LiObj(0).y = posneg(LiZ) * typ61.a / 2
            LiObj(0).z = LiEMass

            LiObj(1) = LiObj(0)
            LiObj(1).y = posneg((LiZ)) * (typ61.F / 2)

            Platte_2 = PlaZyl(LiObj(0), LiObj(1), typ61.k)
            Platte.BooleanOperation(BooleanOperationType.BoolUnite, Platte_2)
            Platte_2.Dispose()

            ' Each plate spans x from -L1/2 to L1/2 and z from the main cylinder top (-x + c) up
            ' to LiEMass - PlateDropZ. It starts 2 beyond F/2 in Y and is extruded to a/2, the Y
            ' difference of points 4 and 0.
            LiObj(0).x = -typ61.L1 / 2
            LiObj(0).y = posneg(LiZ) * (typ61.F / 2 + 2)
            LiObj(0).z = -typ61.x + typ61.c

            LiObj(1) = LiObj(0)
            LiObj(1).z = LiEMass - PlateDropZ
            LiObj(2) = LiObj(1)
            LiObj(2).x += typ61.L1
            LiObj(3) = LiObj(2)
            LiObj(3).z = LiObj(0).z
            LiObj(4) = LiObj(0)
            LiObj(4).y = posneg(LiZ) * typ61.a / 2

            Platte_2 = PlaSurProj(4, LiObj, LiObj(4).y - LiObj(0).y)

            ' Körper vereinigen
            Platte.BooleanOperation(BooleanOperationType.BoolUnite, Platte_2)
            Platte_2.Dispose()
        Next LiZ

        'Bohrung erstellen:
        LiObj(0).x = 0  'Versatz in Y
        LiObj(0).y = -typ61.g / 2
        LiObj(0).z = LiEMass
        LiObj(1) = LiObj(0)
        LiObj(1).y += typ61.g

        ' This cylinder of size D1 spans g along Y at height LiEMass and is united with the body.
        Platte_2 = PlaZyl(LiObj(0), LiObj(1), typ61.D1)

        Platte.BooleanOperation(BooleanOperationType.BoolUnite, Platte_2)
        Platte_2.Dispose()

        typ77anz = 1
        typ77dis = 0

        xDataFuncs.AddXdataToLISEGApart(Platte, strLiArtikel, -99999, -99999, -99999)
        Li61 = Platte

    End Function
End Module
