' Builds a part solid for an article by loading its TYPE51 dimensions, extruding a U-shaped
' section along x and uniting two cylinders that run along y. Each tool cylinder is disposed once
' it has been united, and the result is tagged with the article through AddXdataToLISEGApart.
Imports Autodesk.AutoCAD.DatabaseServices

Module LiType51

    Function Li51(ByVal strLiArtikel As String) As Solid3d
        Dim pkt(8) As Vector
        Dim new_sld As Solid3d = Nothing
        Dim zyl As Solid3d = Nothing
        Dim TYP As TYPE51 = DimDataDb.LiDB_GetType51(strLiArtikel)


        ' Quader
        pkt(0).x = -TYP.B / 2
        pkt(0).y = -TYP.a1 / 2
        pkt(0).z = -TYP.e

        pkt(1) = pkt(0)
        pkt(1).z = pkt(0).z + TYP.c

        pkt(2) = pkt(1)
        pkt(2).y = pkt(2).y + TYP.s

        pkt(3) = pkt(2)
        pkt(3).z = pkt(0).z + TYP.s

        pkt(4) = pkt(3)
        pkt(4).y = -pkt(4).y

        pkt(5) = pkt(4)
        pkt(5).z = pkt(0).z + TYP.c

        pkt(6) = pkt(5)
        pkt(6).y = pkt(6).y + TYP.s

        pkt(7) = pkt(6)
        pkt(7).z = pkt(0).z

        ' pkt(8) is pkt(0) moved B along x, the same length that is passed to PlaSurProj.
        pkt(8) = pkt(0)
        pkt(8).x = pkt(8).x + TYP.B

        new_sld = PlaSurProj(8, pkt, TYP.B)

        ' Zylinder oben
        pkt(0).x = 0
        pkt(0).y = -TYP.a2 / 2
        pkt(0).z = -TYP.d / 2
        pkt(1) = pkt(0)
        pkt(1).y = TYP.a2 / 2
        zyl = PlaZyl(pkt(0), pkt(1), TYP.d)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, zyl)
        zyl.Dispose()

        ' Zylinder unten
        pkt(0).x = 0
        pkt(0).y = -TYP.a1 / 2 - TYP.D1 / 2
        pkt(0).z = -TYP.d / 2
        pkt(1) = pkt(0)
        pkt(1).y = TYP.a1 / 2 + TYP.D1 / 2
        zyl = PlaZyl(pkt(0), pkt(1), TYP.D1)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, zyl)
        zyl.Dispose()

        ' Diverse Vars
        AddXdataToLISEGApart(new_sld, strLiArtikel, -99999, -99999, -99999)

        Return new_sld
    End Function

End Module
