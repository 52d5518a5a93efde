Imports Autodesk.AutoCAD.DatabaseServices
Imports DRALAVIK.Velvavex4Plant3D.GlobalDbVar
Imports DRALAVIK.Velvavex4Plant3D.GlobalVars
Imports DRALAVIK.Velvavex4Plant3D.TransformObjFuncs
Imports DRALAVIK.Velvavex4Plant3D.xDataFuncs
Imports DRALAVIK.Velvavex4Plant3D.TypeDefs
Imports DRALAVIK.Velvavex4Plant3D.Draw2dFuncs
Imports DRALAVIK.Velvavex4Plant3D.Draw3Dobjects
Imports DRALAVIK.Velvavex4Plant3D.TypeStructs

''' <summary>
''' Beam clamp for a flange B wide, the smallest catalogue b_Beam not below LiBreiteEing: a plate
''' under the flange, a jaw round each flange edge and a rod of size d down to z = -LiEMass. The
''' underside of the flange is at z = 0 and the beam runs along X.
''' </summary>
Module LiType78
    '*****Trägerklemme*****************************
    Function Li78(ByVal strLiArtikel As String) As Solid3d
        '***************************************
        Dim LiObj(15) As Vector
        Dim Klemme As Solid3d = Nothing
        Dim Klemme_2 As Solid3d = Nothing
        Dim i As Integer
        Dim typ78 As TYPE78

        typ78 = DimDataDb.LiDB_GetType78(strLiArtikel, LiBreiteEing)

        If insertPartManual = True Then
            LiEMass = typ78.e
        End If

        ' Plate under the flange, B_x long in X, reaching c beyond both flange edges, s thick.
        LiObj(0).x = -typ78.B_x / 2
        LiObj(0).y = -typ78.B / 2 - typ78.c
        LiObj(0).z = 0
        LiObj(1) = LiObj(0) : LiObj(1).x = -LiObj(0).x
        LiObj(2) = LiObj(1) : LiObj(2).y = -LiObj(0).y
        LiObj(3) = LiObj(2) : LiObj(3).x = LiObj(0).x
        Klemme = PlaSurProj(4, LiObj, -typ78.s)

        ' Jaws: a wall c thick beside each flange edge, h high, with a lip reaching m over the
        ' flange and s thick at the top, so the flange fits in a gap h - s high.
        For i = 0 To 1
            LiObj(0).x = -typ78.B_x / 2
            LiObj(0).y = posneg(i) * typ78.B / 2
            LiObj(0).z = 0
            LiObj(1) = LiObj(0) : LiObj(1).y = posneg(i) * (typ78.B / 2 + typ78.c)
            LiObj(2) = LiObj(1) : LiObj(2).z = typ78.h
            LiObj(3) = LiObj(2) : LiObj(3).y = posneg(i) * (typ78.B / 2 - typ78.m)
            LiObj(4) = LiObj(3) : LiObj(4).z = typ78.h - typ78.s
            LiObj(5) = LiObj(4) : LiObj(5).y = LiObj(0).y

            ' Extruded B_x along X.
            Klemme_2 = PlaSurProj(6, LiObj, typ78.B_x)
            Klemme.BooleanOperation(BooleanOperationType.BoolUnite, Klemme_2)
            Klemme_2.Dispose()
        Next

        ' Rod from the flange underside down to -LiEMass; left out when it would not reach below
        ' the plate.
        If LiEMass > typ78.s Then
            LiObj(0).x = 0
            LiObj(0).y = 0
            LiObj(0).z = 0
            LiObj(1) = LiObj(0)
            LiObj(1).z = -LiEMass
            Klemme_2 = PlaZyl(LiObj(0), LiObj(1), typ78.d)
            Klemme.BooleanOperation(BooleanOperationType.BoolUnite, Klemme_2)
            Klemme_2.Dispose()
        End If

        xDataFuncs.AddXdataToLISEGApart(Klemme, strLiArtikel, LiEMass, LiBreiteEing, -99999)
        Li78 = Klemme
    End Function
End Module
