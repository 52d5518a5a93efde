' Builds a part solid from the same U-section as type 51, standing on z = 0, and adds a shaft
' along y at height c - e. The shaft is made of two end stubs of diameter d, two cones and a
' middle cylinder of diameter D2, and a longer D1 cylinder is added too. Each piece is united into
' the section and then disposed, and the finished solid gets the article xdata.
Imports Autodesk.AutoCAD.DatabaseServices

Module LiType52

    Function Li52(ByVal strLiArtikel As String) As Solid3d
        Dim pkt(8) As Vector
        Dim new_sld As Solid3d = Nothing
        Dim zyl As Solid3d = Nothing
        Dim TYP As TYPE52 = DimDataDb.LiDB_GetType52(strLiArtikel)


        ' Quader
        pkt(0).x = -TYP.B / 2
        pkt(0).y = -TYP.a1 / 2
        pkt(0).z = 0

        pkt(1) = pkt(0)
        pkt(1).z = TYP.c

        pkt(2) = pkt(1)
        pkt(2).y = pkt(2).y + TYP.s

        pkt(3) = pkt(2)
        pkt(3).z = TYP.s

        pkt(4) = pkt(3)
        pkt(4).y = -pkt(4).y

        pkt(5) = pkt(4)
        pkt(5).z = TYP.c

        pkt(6) = pkt(5)
        pkt(6).y = pkt(6).y + TYP.s

        pkt(7) = pkt(6)
        pkt(7).z = 0

        pkt(8) = pkt(0)
        pkt(8).x = pkt(8).x + TYP.B

        new_sld = PlaSurProj(8, pkt, TYP.B)

        ' Zylinder links
        pkt(0).x = 0
        pkt(0).y = -TYP.l / 2
        pkt(0).z = TYP.c - TYP.e
        pkt(1) = pkt(0)
        pkt(1).y = pkt(1).y + 5
        zyl = PlaZyl(pkt(0), pkt(1), TYP.d)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, zyl)
        zyl.Dispose()

        ' Zylinder rechts
        pkt(0).x = 0
        pkt(0).y = TYP.l / 2
        pkt(0).z = TYP.c - TYP.e
        pkt(1) = pkt(0)
        pkt(1).y = pkt(1).y - 5
        zyl = PlaZyl(pkt(0), pkt(1), TYP.d)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, zyl)
        zyl.Dispose()

        ' Zylinder unten
        pkt(0).x = 0
        pkt(0).y = -TYP.a1 / 2 - TYP.D1 / 2
        pkt(0).z = TYP.c - TYP.e
        pkt(1) = pkt(0)
        pkt(1).y = TYP.a1 / 2 + TYP.D1 / 2
        zyl = PlaZyl(pkt(0), pkt(1), TYP.D1)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, zyl)
        zyl.Dispose()

        ' The 10 subtracted covers the two 5-long stubs. Stubs, two cones of length rad_x and the
        ' middle piece therefore fill l exactly. With l = 200 and rad_x = 15, lTemp = 160, which
        ' gives a stub at -100..-95, a cone at -95..-80 and the middle at -80..80.
        Dim rad_x As Double = 0.5 * (TYP.d - TYP.D2) * System.Math.Tan(70 * Piover180)
        Dim lTemp As Double = (TYP.l - 2 * rad_x - 10)
        ' Zylinder Mitte
        pkt(0).x = 0
        pkt(0).y = -lTemp / 2
        pkt(0).z = TYP.c - TYP.e
        pkt(1) = pkt(0)
        pkt(1).y = lTemp / 2
        zyl = PlaZyl(pkt(0), pkt(1), TYP.D2)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, zyl)
        zyl.Dispose()

        'Konische vorne
        pkt(0).x = 0
        pkt(0).y = -TYP.l / 2 + 5
        pkt(0).z = TYP.c - TYP.e
        pkt(1) = pkt(0)
        pkt(1).y = -lTemp / 2
        zyl = PlaKonZyl(pkt(0), pkt(1), TYP.d, TYP.D2)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, zyl)
        zyl.Dispose()

        'Konische hinten
        pkt(0).x = 0
        pkt(0).y = TYP.l / 2 - 5
        pkt(0).z = TYP.c - TYP.e
        pkt(1) = pkt(0)
        pkt(1).y = lTemp / 2
        zyl = PlaKonZyl(pkt(0), pkt(1), TYP.d, TYP.D2)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, zyl)
        zyl.Dispose()

        ' Diverse Vars
        AddXdataToLISEGApart(new_sld, strLiArtikel, -99999, -99999, -99999)

        Return new_sld

    End Function

End Module
