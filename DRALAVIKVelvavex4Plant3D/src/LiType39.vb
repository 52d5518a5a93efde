Imports Autodesk.AutoCAD.DatabaseServices

Imports System.Math


Imports DRALAVIK.Velvavex4Plant3D.TypeStructs


Module LiType39
    '
    '------Li39-------------------------
    Public Function Li39(ByVal strLiArtikel As String) As Solid3d
        ' Only eTa(0) and eTa(1) are used. Each section resets both before drawing one cylinder
        ' from eTa(0) to eTa(1).
        Dim eTa(15) As Vector
        Dim sPartNew As Solid3d = Nothing, sPartTmp As Solid3d = Nothing
        '
        Dim lityp39 As TYPE39 = GlobalDbVar.DimDataDb.LiDB_GetType39(strLiArtikel)
        '
        Dim actEMass As Double = (GlobalVars.LiEMass - lityp39.a - lityp39.m) / 2
        '
        eTa(0).x = 0 : eTa(0).y = -lityp39.B / 2 : eTa(0).z = 0
        ' Vector is a structure, so this copies eTa(0), and the next line moves only the copy.
        eTa(1) = eTa(0)
        ' The top cylinder runs along y from -B/2 to +B/2 at the origin and is sized by a. The
        ' last section repeats it at z = -LiEMass.
        eTa(1).y = eTa(0).y + lityp39.B
        '
        sPartNew = Draw3Dobjects.PlaZyl(eTa(0), eTa(1), lityp39.a)
        '
        eTa(0).x = 0 : eTa(0).y = 0 : eTa(0).z = -lityp39.a / 2
        ' The three vertical pieces stack downward from z = -a/2 over actEMass, m and actEMass,
        ' and end at -LiEMass + a/2. Example: LiEMass 300, a 40 and m 60 give actEMass 100, so the
        ' pieces span -20 to -120, -120 to -180 and -180 to -280, and -280 is a/2 above the bottom
        ' axis at -300.
        eTa(1) = eTa(0)
        eTa(1).z = eTa(1).z - actEMass
        '
        sPartTmp = Draw3Dobjects.PlaZyl(eTa(0), eTa(1), lityp39.B)
        sPartNew.BooleanOperation(BooleanOperationType.BoolUnite, sPartTmp)
        ' Each temporary cylinder is disposed once it is united, because only sPartNew is
        ' returned.
        sPartTmp.Dispose()
        '
        eTa(0).x = 0 : eTa(0).y = 0 : eTa(0).z = -lityp39.a / 2 - actEMass
        eTa(1) = eTa(0)
        eTa(1).z = eTa(0).z - lityp39.m
        '
        sPartTmp = Draw3Dobjects.PlaZyl(eTa(0), eTa(1), lityp39.d)
        sPartNew.BooleanOperation(BooleanOperationType.BoolUnite, sPartTmp)
        sPartTmp.Dispose()
        '
        eTa(0).x = 0 : eTa(0).y = 0 : eTa(0).z = -lityp39.a / 2 - actEMass - lityp39.m
        eTa(1) = eTa(0)
        eTa(1).z = eTa(1).z - actEMass
        '
        sPartTmp = Draw3Dobjects.PlaZyl(eTa(0), eTa(1), lityp39.B)
        sPartNew.BooleanOperation(BooleanOperationType.BoolUnite, sPartTmp)
        sPartTmp.Dispose()
        '
        eTa(0).x = 0 : eTa(0).y = -lityp39.B / 2 : eTa(0).z = -GlobalVars.LiEMass
        eTa(1) = eTa(0)
        eTa(1).y = eTa(1).y + lityp39.B
        '
        sPartTmp = Draw3Dobjects.PlaZyl(eTa(0), eTa(1), lityp39.a)
        sPartNew.BooleanOperation(BooleanOperationType.BoolUnite, sPartTmp)
        sPartTmp.Dispose()
        '
        xDataFuncs.AddXdataToLISEGApart(sPartNew, strLiArtikel, GlobalVars.LiEMass, -99999, -99999)
        '
        Li39 = sPartNew

    End Function
End Module
