' Builds the clamp as one cylinder of size a along Z and tags it with extended data that carries
' no LiEMass. It has no manual-insertion branch and neither reads nor changes LiEMass or LiRohrDM.
Imports Autodesk.AutoCAD.DatabaseServices
Imports DRALAVIK.Velvavex4Plant3D.GlobalDbVar
Imports DRALAVIK.Velvavex4Plant3D.GlobalVars
Imports DRALAVIK.Velvavex4Plant3D.TransformObjFuncs
Imports DRALAVIK.Velvavex4Plant3D.xDataFuncs
Imports DRALAVIK.Velvavex4Plant3D.TypeDefs
Imports DRALAVIK.Velvavex4Plant3D.Draw2dFuncs
Imports DRALAVIK.Velvavex4Plant3D.Draw3Dobjects
Imports DRALAVIK.Velvavex4Plant3D.TypeStructs

Module LiType62
    '*****U-Bügelrohrklemme mit Gewinde (Außengewinde)****
    'Rh: Rohrklemme liegend mit zusätzlichem Sechskantbügel:
    Function Li62(ByVal strLiArtikel As String) As Solid3d
        '***************************************
        Dim LiObj(1) As Vector
        Dim New3DSolid As Solid3d = Nothing
        Dim typ62 As TYPE62

        'Typ62 aus der AccessDB lesen:
        typ62 = DimDataDb.LiDB_GetType62(strLiArtikel)

        LiObj(0).x = 0
        LiObj(0).y = 0
        LiObj(0).z = typ62.x
        LiObj(1).x = 0
        LiObj(1).y = 0
        ' B is the cylinder length measured downward from x; for example, x = 20 and B = 100 give
        ' a span from 20 to -80.
        LiObj(1).z = -typ62.B + typ62.x

        'U-Bügelrohrklemme mit Gewinde erstellen:
        New3DSolid = PlaZyl(LiObj(0), LiObj(1), typ62.a)

        xDataFuncs.AddXdataToLISEGApart(New3DSolid, strLiArtikel, -99999, -99999, -99999)
        Li62 = New3DSolid
    End Function
End Module
