' Builds a type-53 solid and picks the variant from the fifth character of the article. One
' variant is a sloped body with bored cylinders. The other reuses that body and adds mirrored side
' channels and cylinders. Li_53_29 passes a length override to Li_53_19 through N_typ53_29, so it
' sets the field just before the call and resets it to 0 afterwards. Both variants also fill
' DimPkt.
Imports Autodesk.AutoCAD.DatabaseServices

Module LiType53

    ''' <summary>
    ''' Two points on the z axis. Li_53_19 fills them only when no override is active; otherwise
    ''' Li_53_29 fills them, with the bottom at -E1.
    ''' </summary>
    Dim DimPkt(2) As Vector
    ''' <summary>
    ''' This is nonzero only while Li_53_29 is inside its call to Li_53_19, where it replaces TYP.h,
    ''' the extrusion length of the body.
    ''' </summary>
    Dim N_typ53_29 As Double

    Function Li53(ByVal strLiArtikel As String) As Solid3d
        Dim new_sld As Solid3d

        ' Mid is 1-based, so for example "ABCD1E" is built by Li_53_19 and "ABCD2E" by Li_53_29.
        If Mid(strLiArtikel, 5, 1) = "1" Then
            new_sld = Li_53_19(strLiArtikel)
            AddXdataToLISEGApart(new_sld, strLiArtikel, -99999, -99999, -99999)
        Else
            new_sld = Li_53_29(strLiArtikel)
            AddXdataToLISEGApart(new_sld, strLiArtikel, -99999, LiBreiteEing, -99999)
        End If

        Return new_sld
    End Function

    ''' <summary>
    ''' Angles are written in degrees and converted with /360 * 2 * PI. In the y-z plane the names
    ''' ending in x and the X/Y variables often hold z or y values that do not match their letters.
    ''' </summary>
    Function Li_53_19(ByVal strLiArtikel As String) As Solid3d
        Dim pkt(15) As Vector
        Dim X01, X11, Y11, X12, Y12, X21, Y21, X22, Y22, ym, l2, ds As Double
        Dim new_sld As Solid3d = Nothing
        Dim zyl As Solid3d = Nothing
        Dim TYP As TYPE53_19 = DimDataDb.LiDB_GetType53_19(strLiArtikel)

        If N_typ53_29 <> 0 Then
            TYP.h = N_typ53_29
        Else
            DimPkt(0).x = 0
            DimPkt(0).y = 0
            DimPkt(0).z = System.Math.Abs(LiHoehendiff)
            DimPkt(1).x = 0
            DimPkt(1).y = 0
            DimPkt(1).z = -(TYP.E1 + TYP.s)
        End If

        ' The wall slopes are 20° off vertical. y21_T_1 widens the half-width at z = F by F*tan
        ' 20°, so the section is widest at z = 0.
        Dim y01_T_1 As Double = TYP.c / 2 + TYP.s * System.Math.Cos(20 / 360 * 2 * System.Math.PI) + TYP.l * System.Math.Cos(110 / 360 * 2 * System.Math.PI)
        Dim y21_T_1 As Double = y01_T_1 + (TYP.F * System.Math.Tan(20 / 360 * 2 * System.Math.PI))

        Dim x01_T_2 As Double = 0
        Dim y11_T_2 As Double = y01_T_1 - (TYP.s * System.Math.Cos(20 / 360 * 2 * System.Math.PI))
        Dim x11_T_2 As Double = TYP.F - (TYP.s * System.Math.Sin(20 / 360 * 2 * System.Math.PI))

        Dim x11_T_3 As Double = x11_T_2 - TYP.s
        Dim y21_T_3 As Double = y11_T_2 + (x11_T_3 * System.Math.Tan(20 / 360 * 2 * System.Math.PI))

        Dim x01_T_5 As Double = TYP.s

        ' The outline in the plane x = -h/2 goes down the +y outer wall and across the base at z =
        ' 0. It then goes up the -y wall and returns along the inner faces, which are offset by s,
        ' with the inner base at z = s.
        pkt(0).x = -TYP.h / 2
        pkt(0).y = y01_T_1
        pkt(0).z = TYP.F

        pkt(1).x = pkt(0).x
        pkt(1).y = y21_T_1
        pkt(1).z = x01_T_2
        pkt(2).x = pkt(0).x
        pkt(2).y = -pkt(1).y
        pkt(2).z = x01_T_2
        pkt(3).x = pkt(0).x
        pkt(3).y = -pkt(0).y
        pkt(3).z = TYP.F

        pkt(4).x = pkt(0).x
        pkt(4).y = -y11_T_2
        pkt(4).z = x11_T_2

        pkt(5).x = pkt(0).x
        pkt(5).y = -y21_T_3
        pkt(5).z = x01_T_5
        pkt(6).x = pkt(0).x
        pkt(6).y = y21_T_3
        pkt(6).z = x01_T_5
        pkt(7).x = pkt(0).x
        pkt(7).y = y11_T_2
        pkt(7).z = x11_T_2

        pkt(8) = pkt(0)
        pkt(8).x = pkt(8).x + TYP.h
        new_sld = PlaSurProj(8, pkt, TYP.h)

        'Bohrungsausschnitt vorne eckig

        pkt(0).x = -TYP.H1 / 2
        pkt(0).y = -TYP.a1 / 2
        pkt(0).z = TYP.s
        pkt(1).x = pkt(0).x
        pkt(1).y = -TYP.a1 / 2
        pkt(1).z = TYP.s + TYP.E1 - ((TYP.a1 - TYP.f1) / 2) * System.Math.Tan(70 / 360 * 2 * System.Math.PI)
        pkt(2).x = pkt(0).x
        pkt(2).y = -TYP.f1 / 2
        pkt(2).z = TYP.s + TYP.E1
        pkt(3).x = pkt(0).x
        pkt(3).y = pkt(2).y + (TYP.n1 * System.Math.Tan(70 / 360 * 2 * System.Math.PI))
        pkt(3).z = pkt(2).z - TYP.n1
        pkt(4).x = pkt(0).x
        pkt(4).y = -pkt(3).y
        pkt(4).z = pkt(3).z
        pkt(5).x = pkt(0).x
        pkt(5).y = -pkt(2).y
        pkt(5).z = pkt(2).z
        pkt(6).x = pkt(0).x
        pkt(6).y = -pkt(1).y
        pkt(6).z = pkt(1).z
        pkt(7) = pkt(0)
        pkt(7).y = -pkt(7).y
        pkt(8) = pkt(0)
        pkt(8).x = pkt(8).x + TYP.H1
        zyl = PlaSurProj(8, pkt, TYP.H1)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, zyl)
        zyl.Dispose()


        Dim TAN1 As Double = System.Math.Tan(70 / 360 * 2 * System.Math.PI)
        Dim TAN2 As Double = System.Math.Tan(-20 / 360 * 2 * System.Math.PI)

        ' The pivot (X21, ym) lies at y = -c/2. Both sines are negative, so l and s lower its
        ' height below F.
        X21 = -TYP.c / 2
        ym = TYP.F + (TYP.l * System.Math.Sin(250 / 360 * 2 * System.Math.PI)) +
             (TYP.s * System.Math.Sin(340 / 360 * 2 * System.Math.PI))
        Y21 = -TYP.a1 / 2
        ' X11 here is the height of pkt(1) of the block, so the line z = TAN1*y + Y21 follows the
        ' block's 70° chamfer.
        X11 = TYP.s + TYP.E1 - ((TYP.a1 - TYP.f1) / 2) * System.Math.Tan(70 / 360 * 2 * System.Math.PI)
        Y21 = X11 - TAN1 * Y21
        ' X01 is the intercept of the -20° line through the pivot. Setting the two lines equal
        ' gives the y value Y11, and X11 is then reused for the z value of that intersection.
        X01 = ym - TAN2 * X21
        Y11 = (Y21 - X01) / (TAN2 - TAN1)
        X11 = (TAN1 * Y11) + Y21
        'l 2
        l2 = Math.nmWurzel(Math.nmQuadrat((X21 - Y11)) + Math.nmQuadrat((ym - X11)))
        ds = (l2 - TYP.L2) / 2
        X12 = (X21 + (ds * System.Math.Cos((System.Math.PI * 2) * -20 / 360)))
        Y12 = (ym + (ds * System.Math.Sin((System.Math.PI * 2) * -20 / 360)))
        Y22 = X12 + TYP.L2 * System.Math.Cos((System.Math.PI * 2) * -20 / 360)
        X22 = Y12 + TYP.L2 * System.Math.Sin((System.Math.PI * 2) * -20 / 360)
        'Zylinder seitlich
        pkt(0).x = 0
        pkt(0).y = X12
        pkt(0).z = Y12
        pkt(1).x = 0
        pkt(1).y = Y22
        pkt(1).z = X22
        zyl = PlaZyl(pkt(0), pkt(1), TYP.D2)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, zyl)
        zyl.Dispose()

        pkt(0).y = -pkt(0).y
        pkt(1).y = -pkt(1).y
        zyl = PlaZyl(pkt(0), pkt(1), TYP.D2)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, zyl)
        zyl.Dispose()

        'unterer Bohrung Zylinder(Zyl2)
        pkt(0).x = 0
        pkt(0).y = X21 + ((TYP.s + (TYP.d21 / 2)) * System.Math.Cos((System.Math.PI * 2) * 160 / 360))
        pkt(0).z = ym + ((TYP.s + (TYP.d21 / 2)) * System.Math.Sin((System.Math.PI * 2) * 160 / 360))
        pkt(1).x = 0
        pkt(1).y = Y11
        pkt(1).z = X11
        zyl = PlaZyl(pkt(0), pkt(1), TYP.d21)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, zyl)
        zyl.Dispose()

        pkt(0).y = -pkt(0).y
        pkt(1).y = -pkt(1).y
        zyl = PlaZyl(pkt(0), pkt(1), TYP.d21)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, zyl)
        zyl.Dispose()

        Return new_sld
    End Function

    ''' <summary>
    ''' Loads TYPE53_29 and the matching TYPE53_19 row, and builds that body with length n, raised
    ''' by c/2 - g. It then unites mirrored channels and cylinders, each shifted by TypePkt = (0, 0,
    ''' -E1), and finally lifts the whole solid by h.
    ''' </summary>
    Function Li_53_29(ByVal strLiArtikel As String) As Solid3d
        Dim pkt(15) As Vector

        Dim new_sld As Solid3d
        Dim TypePkt As Vector

        Dim sld_seitlich As Entity
        Dim sld_schlitz As Entity
        Dim sld_sprengring As Entity
        Dim sld_schlitz2 As Entity

        Dim TypNr As String = strLiArtikel
        Dim TYP As TYPE53_29 = DimDataDb.LiDB_GetType53_29(strLiArtikel)
        Dim TYP53_19 As TYPE53_19

        TYP53_29_X = TYP.h

        ' This puts "1" in fifth place, keeps the sixth character and drops anything after it, so
        ' "ABCD2EF" becomes "ABCD1E".
        strLiArtikel = Left(strLiArtikel, 4) + "1" + Mid(strLiArtikel, 6, 1)
        TYP53_19 = DimDataDb.LiDB_GetType53_19(strLiArtikel)

        DimPkt(0).x = 0
        DimPkt(0).y = 0
        DimPkt(0).z = System.Math.Abs(LiHoehendiff)

        DimPkt(1).x = 0
        DimPkt(1).y = 0
        DimPkt(1).z = -(TYP53_19.E1)

        pkt(0).x = 0
        pkt(0).y = 0
        pkt(0).z = (TYP.c / 2) - TYP.g

        ' The field must be set before the call so the body uses n instead of h. It is reset below
        ' so that later stand-alone calls use their own h.
        N_typ53_29 = TYP.n

        new_sld = Li_53_19(strLiArtikel)
        MoveObject(new_sld, pkt(0).x, pkt(0).y, pkt(0).z)

        pkt(0).x = 0
        pkt(0).y = 0
        pkt(0).z = -(TYP53_19.E1)
        TypePkt = pkt(0)

        strLiArtikel = TypNr
        N_typ53_29 = 0

        'Sechskantregion Vorne

        pkt(0).x = TYP.a / 2 + TYP.s
        pkt(0).y = -LiBreiteEing / 2 - TYP.Ages / 2
        pkt(0).z = 0
        pkt(1) = pkt(0)
        pkt(1).z = TYP.h
        pkt(2) = pkt(1)
        pkt(2).x = pkt(2).x - TYP.F
        pkt(3) = pkt(2)
        pkt(3).z = pkt(3).z - TYP.s
        pkt(4) = pkt(3)
        pkt(4).x = pkt(1).x - TYP.s
        pkt(5) = pkt(4)
        pkt(5).z = TYP.s
        pkt(6) = pkt(5)
        pkt(6).x = pkt(2).x
        pkt(7) = pkt(6)
        pkt(7).z = 0
        pkt(8) = pkt(0)
        pkt(8).y = pkt(8).y + LiBreiteEing + TYP.Ages

        ' The extrusion length makes the channel symmetric about y = 0; for example, 300 and 40
        ' give y from -170 to 170. The half-turn copy therefore covers the same y range on the -x
        ' side.
        sld_seitlich = PlaSurProj(8, pkt, pkt(8).y - pkt(0).y)
        MoveObject(sld_seitlich, TypePkt.x, TypePkt.y, TypePkt.z)
        sld_schlitz = sld_seitlich.Clone
        RotateObjectAboutZ(sld_schlitz, System.Math.PI)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, sld_seitlich)
        sld_seitlich.Dispose()
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, sld_schlitz)
        sld_schlitz.Dispose()

        'Seitlicher Zylinder

        pkt(0).x = -TYP.a / 2 + 4
        pkt(0).y = -TYP.B / 2
        pkt(0).z = TYP.s + (TYP.c / 2)
        pkt(1) = pkt(0)
        pkt(1).x = (TYP.a / 2) - 4

        sld_seitlich = PlaZyl(pkt(0), pkt(1), TYP.d)
        MoveObject(sld_seitlich, TypePkt.x, TypePkt.y, TypePkt.z)
        sld_schlitz = sld_seitlich.Clone
        RotateObjectAboutZ(sld_schlitz, System.Math.PI)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, sld_seitlich)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, sld_schlitz)
        sld_seitlich.Dispose()
        sld_schlitz.Dispose()

        'Sichlitzvorne
        pkt(0).x = -TYP.a / 2 + 4
        pkt(0).y = -TYP.B / 2
        pkt(0).z = TYP.s + (TYP.c / 2)
        pkt(1) = pkt(0)
        pkt(1).x = (-TYP.a / 2) - TYP.s + TYP.F + 0.5


        sld_seitlich = PlaZyl(pkt(0), pkt(1), TYP.c)
        MoveObject(sld_seitlich, TypePkt.x, TypePkt.y, TypePkt.z)
        pkt(5).x = 0
        pkt(5).y = -(TYP.B)
        pkt(5).z = 0
        sld_schlitz = PlaZyl(pkt(0), pkt(1), TYP.c)
        RotateObjectAboutZ(sld_schlitz, System.Math.PI)
        MoveObject(sld_schlitz, pkt(5).x, pkt(5).y, pkt(5).z)
        MoveObject(sld_schlitz, TypePkt.x, TypePkt.y, TypePkt.z)


        sld_sprengring = PlaZyl(pkt(0), pkt(1), TYP.c)
        RotateObjectAboutZ(sld_sprengring, System.Math.PI)
        MoveObject(sld_sprengring, TypePkt.x, TypePkt.y, TypePkt.z)

        sld_schlitz2 = PlaZyl(pkt(0), pkt(1), TYP.c)
        RotateObjectAboutZ(sld_schlitz2, System.Math.PI)
        MoveObject(sld_schlitz2, pkt(5).x, pkt(5).y, pkt(5).z)
        MoveObject(sld_schlitz2, TypePkt.x, TypePkt.y, TypePkt.z)


        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, sld_seitlich)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, sld_schlitz)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, sld_sprengring)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, sld_schlitz2)

        sld_seitlich.Dispose()
        sld_schlitz.Dispose()
        sld_sprengring.Dispose()
        sld_schlitz2.Dispose()

        ' Short disks of diameter F, 3 long, begin where the slot cylinders end and are placed
        ' with the same half turns and -B moves.
        pkt(0) = pkt(1)
        pkt(1).x = pkt(1).x + 3
        sld_seitlich = PlaZyl(pkt(0), pkt(1), TYP.F)
        MoveObject(sld_seitlich, TypePkt.x, TypePkt.y, TypePkt.z)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, sld_seitlich)
        sld_seitlich.Dispose()

        pkt(5).x = 0
        pkt(5).y = -(TYP.B)
        pkt(5).z = 0
        sld_seitlich = PlaZyl(pkt(0), pkt(1), TYP.F)
        RotateObjectAboutZ(sld_seitlich, System.Math.PI)
        MoveObject(sld_seitlich, pkt(5).x, pkt(5).y, pkt(5).z)
        MoveObject(sld_seitlich, TypePkt.x, TypePkt.y, TypePkt.z)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, sld_seitlich)
        sld_seitlich.Dispose()

        sld_seitlich = PlaZyl(pkt(0), pkt(1), TYP.F)
        RotateObjectAboutZ(sld_seitlich, System.Math.PI)
        MoveObject(sld_seitlich, TypePkt.x, TypePkt.y, TypePkt.z)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, sld_seitlich)
        sld_seitlich.Dispose()

        sld_seitlich = PlaZyl(pkt(0), pkt(1), TYP.F)
        RotateObjectAboutZ(sld_seitlich, System.Math.PI)
        MoveObject(sld_seitlich, pkt(5).x, pkt(5).y, pkt(5).z)
        MoveObject(sld_seitlich, TypePkt.x, TypePkt.y, TypePkt.z)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, sld_seitlich)
        sld_seitlich.Dispose()

        ' The D2 and D1 cylinders lie a distance z inside each channel end at height s + c/2. D2
        ' spans the width a, and D1 reaches s + D1/2 past each outer wall face.
        pkt(0).x = -TYP.a / 2
        pkt(0).y = -LiBreiteEing / 2 - TYP.Ages / 2 + TYP.z
        pkt(0).z = TYP.s + (TYP.c / 2)
        pkt(1) = pkt(0)
        pkt(1).x = TYP.a / 2
        sld_seitlich = PlaZyl(pkt(0), pkt(1), TYP.D2)
        MoveObject(sld_seitlich, TypePkt.x, TypePkt.y, TypePkt.z)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, sld_seitlich)
        sld_seitlich.Dispose()

        sld_seitlich = PlaZyl(pkt(0), pkt(1), TYP.D2)
        RotateObjectAboutZ(sld_seitlich, System.Math.PI)
        MoveObject(sld_seitlich, TypePkt.x, TypePkt.y, TypePkt.z)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, sld_seitlich)
        sld_seitlich.Dispose()


        pkt(0).x = -TYP.a / 2 - TYP.s - (TYP.D1 / 2)
        pkt(0).y = -LiBreiteEing / 2 - TYP.Ages / 2 + TYP.z
        pkt(0).z = TYP.s + (TYP.c / 2)
        pkt(1) = pkt(0)
        pkt(1).x = (TYP.a / 2) + TYP.s + (TYP.D1 / 2)
        sld_seitlich = PlaZyl(pkt(0), pkt(1), TYP.D1)
        MoveObject(sld_seitlich, TypePkt.x, TypePkt.y, TypePkt.z)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, sld_seitlich)
        sld_seitlich.Dispose()

        sld_seitlich = PlaZyl(pkt(0), pkt(1), TYP.D1)
        RotateObjectAboutZ(sld_seitlich, System.Math.PI)
        MoveObject(sld_seitlich, TypePkt.x, TypePkt.y, TypePkt.z)
        new_sld.BooleanOperation(BooleanOperationType.BoolUnite, sld_seitlich)
        sld_seitlich.Dispose()

        ' The lift by h applies to the whole union, including the body already raised by c/2 - g
        ' and the parts shifted by -E1.
        MoveObject(new_sld, 0, 0, TYP.h)

        Return new_sld

    End Function
End Module
