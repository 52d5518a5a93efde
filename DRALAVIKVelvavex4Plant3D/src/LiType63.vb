' Builds the clamp as one cylinder of size S along Z, centred on the origin with length M, and
' tags it with extended data that carries no LiEMass. No shared offset or diameter is read or set.
Imports Autodesk.AutoCAD.DatabaseServices
Imports DRALAVIK.Velvavex4Plant3D.GlobalDbVar
Imports DRALAVIK.Velvavex4Plant3D.GlobalVars
Imports DRALAVIK.Velvavex4Plant3D.TransformObjFuncs
Imports DRALAVIK.Velvavex4Plant3D.xDataFuncs
Imports DRALAVIK.Velvavex4Plant3D.TypeDefs
Imports DRALAVIK.Velvavex4Plant3D.Draw2dFuncs
Imports DRALAVIK.Velvavex4Plant3D.Draw3Dobjects
Imports DRALAVIK.Velvavex4Plant3D.TypeStructs

Module LiType63
    '*****Einstellbare Schlauchklemme mit Treibstift****Rh: Spannbügel =-)
    Function Li63(ByVal strLiArtikel As String) As Solid3d
        '***************************************
        Dim LiObj(1) As Vector
        Dim New3DSolid As Solid3d = Nothing
        Dim typ63 As TYPE63

        'Typ63 aus der AccessDB lesen:
        typ63 = DimDataDb.LiDB_GetType63(strLiArtikel)

        LiObj(0).x = 0
        LiObj(0).y = 0
        LiObj(0).z = typ63.M / 2
        LiObj(1).x = 0
        LiObj(1).y = 0
        ' Mirroring the start point makes the cylinder symmetric about z = 0; for example, M = 60
        ' spans 30 to -30.
        LiObj(1).z = -LiObj(0).z

        New3DSolid = PlaZyl(LiObj(0), LiObj(1), typ63.S)

        xDataFuncs.AddXdataToLISEGApart(New3DSolid, strLiArtikel, -99999, -99999, -99999)
        Li63 = New3DSolid
    End Function
End Module
