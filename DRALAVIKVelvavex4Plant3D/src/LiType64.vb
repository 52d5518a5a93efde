' Builds the clamp as one cylinder of size a along Z, centred on the origin with length B, and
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

Module LiType64
    '*****Durchziehschelle***************************
    Function Li64(ByVal strLiArtikel As String) As Solid3d
        '***************************************
        Dim LiObj(1) As Vector
        Dim New3DSolid As Solid3d
        Dim typ64 As TYPE64

        'Typ64 aus der AccessDB lesen:
        typ64 = DimDataDb.LiDB_GetType64(strLiArtikel)

        LiObj(0).x = 0
        LiObj(0).y = 0
        ' Half of B lies above the origin and half below; for example, B = 80 spans 40 to -40.
        LiObj(0).z = typ64.B / 2
        LiObj(1).x = 0
        LiObj(1).y = 0
        LiObj(1).z = -typ64.B / 2

        'Zylinder (Rohr) erstellen:
        New3DSolid = PlaZyl(LiObj(0), LiObj(1), typ64.a)

        xDataFuncs.AddXdataToLISEGApart(New3DSolid, strLiArtikel, -99999, -99999, -99999)

        Li64 = New3DSolid
    End Function
End Module
