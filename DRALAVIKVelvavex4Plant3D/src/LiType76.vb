''' <summary>
''' Builds weld-on attachment solids, and Li76 picks the variant from the article string. Li_76_0
''' shapes two L-section plates on either side of a pipe of diameter Durchmesser, with a lug at each
''' corner. Li_76_1 shapes one angle plate with a lug and a turned copy of it. In both, every piece
''' is united into the first solid and then disposed.
''' </summary>
Module LiType76 ' Anschweissstuecke

    Public Function Li76(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        ' Mid is 1-based, so this tests the third and fourth characters; only "00" there selects
        ' the pipe variant.
        If Mid(strLiArtikel, 3, 2) = "00" Then
            Li76 = Li_76_0(strLiArtikel)
        Else
            Li76 = Li_76_1(strLiArtikel)
        End If

    End Function

    Public Function Li_76_0(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        'SK-Rohrdurchmesser   
        'Stahlklemme im Bild mit Durchmesser  = LiEMass

        Dim Eck(0 To 15) As TypeDefs.Vector
        Dim Type76Dims0 As TypeStructs.TYPE760
        Dim Durchmesser As Integer
        Dim Bauteilbreite As Double
        Dim LoryKV1 As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim LoryKV2 As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim LoryKV3 As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim LoryPV1 As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim LoryPV2 As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim cx As Double

        Type76Dims0 = GlobalDbVar.DimDataDb.LiDB_GetType760(strLiArtikel)

        ' Manual insertion forces a pipe diameter of 100; otherwise LiEMass is used, rounded to a
        ' whole number because Durchmesser is an Integer.
        If insertPartManual = True Then
            Durchmesser = 100 'Zwangswert für Rohrdurchmesser
        Else
            Durchmesser = LiEMass
        End If

        If insertPartManual = True Then
            'Zwangswert für Bauteilbreite
            cx = Type76Dims0.bmin
        Else
            cx = LiBreiteArtikel
        End If

        ' For example, cx = 100 and c = 10 give a total width of 120.
        Bauteilbreite = cx + 2 * Type76Dims0.c

        ' Ansatzstück A
        Eck(0).x = -Bauteilbreite / 2 : Eck(0).y = -Durchmesser / 2 - Type76Dims0.a2 : Eck(0).z = 0
        ' The yz profile is an L of thickness s, with a foot from y = -Durchmesser/2 - a2 to
        ' -Durchmesser/2 and an upright a1 high against the pipe; Durchmesser = 100 and a2 = 50
        ' put the foot at y -100 to -50.
        Eck(1) = Eck(0)
        Eck(1).z += Type76Dims0.s
        Eck(2) = Eck(1)
        Eck(2).y = Eck(2).y + Type76Dims0.a2 - Type76Dims0.s
        Eck(3) = Eck(2)
        Eck(3).z = Eck(3).z + Type76Dims0.a1 - Type76Dims0.s
        Eck(4) = Eck(3)
        Eck(4).y += Type76Dims0.s
        Eck(5) = Eck(4)
        Eck(5).z = Eck(0).z
        Eck(6) = Eck(0)
        Eck(6).x = Eck(6).x + cx + 2 * Type76Dims0.c
        ' The L is extruded along x by the full Bauteilbreite, then a copy turned by π forms the
        ' plate on the other side of the pipe.
        LoryKV2 = Draw3Dobjects.PlaSurProj(6, Eck, Eck(6).x - Eck(0).x)
        LoryKV1 = LoryKV2.Clone()
        TransformObjFuncs.RotateObjectAboutZ(LoryKV1, System.Math.PI)
        LoryKV2.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, LoryKV1)
        LoryKV1.Dispose()

        ' Ansatzstück K
        Eck(0).x = -cx / 2 - Type76Dims0.k1 : Eck(0).y = -Durchmesser / 2 - Type76Dims0.a2 / 2 - Type76Dims0.k5 / 2 : Eck(0).z = 0
        ' The profile is in xz, reaching k1 beyond half of the plate width cx and k4 deep. It is
        ' extruded k5 along y and centred on the plate leg at -Durchmesser/2 - a2/2.
        Eck(1) = Eck(0)
        ' The outline drops k4 deep over its first k2 of width and k3 deep over the rest, up to x
        ' = -cx/2.
        Eck(1).z = Eck(1).z - Type76Dims0.k4
        Eck(2) = Eck(1)
        Eck(2).x += Type76Dims0.k2
        Eck(3) = Eck(2)
        Eck(3).z = Eck(3).z + Type76Dims0.k4 - Type76Dims0.k3
        Eck(4) = Eck(3)
        Eck(4).x = Eck(0).x + Type76Dims0.k1
        Eck(5) = Eck(4)
        Eck(5).z = Eck(0).z
        Eck(6) = Eck(0)
        Eck(6).y += Type76Dims0.k5
        LoryKV1 = Draw3Dobjects.PlaSurProj(6, Eck, Eck(6).y - Eck(0).y)

        ' Ansatzstück F 
        Eck(0).x = 0 : Eck(0).y = -Durchmesser / 2 - Type76Dims0.a2 / 2 : Eck(0).z = 0
        ' LoryKV1 sits at y = -Durchmesser/2 - a2/2, and LoryPV2 is that lug moved by Durchmesser
        ' + a2. LoryKV3 is a copy turned by π, and LoryPV1 is LoryKV3 moved back by the same
        ' amount, giving four corner lugs. For example, Durchmesser 100 and a2 50 give -75 and
        ' +75.
        LoryKV3 = LoryKV1.Clone()
        TransformObjFuncs.RotateObjectAboutZ(LoryKV3, System.Math.PI)
        LoryPV2 = LoryKV1.Clone()
        TransformObjFuncs.MoveObject(LoryPV2, 0, Durchmesser + Type76Dims0.a2, 0)
        LoryPV1 = LoryKV3.Clone()
        TransformObjFuncs.MoveObject(LoryPV1, 0, -Durchmesser - Type76Dims0.a2, 0)

        ' Montage Ansatzstuecke zur Ansatzplatte 
        LoryKV2.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, LoryKV1)
        LoryKV2.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, LoryKV3)
        LoryKV2.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, LoryPV2)
        LoryKV2.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, LoryPV1)
        LoryKV1.Dispose()
        LoryKV3.Dispose()
        LoryPV2.Dispose()
        LoryPV1.Dispose()

        ' XData für "DRALAVIK"-Teile hinzufügen
        xDataFuncs.AddXdataToLISEGApart(LoryKV2, strLiArtikel, , LiBreiteArtikel, Durchmesser)

        Li_76_0 = LoryKV2

    End Function
    'Stahlklemme im Bild mit Blechdicke = LiEMass
    Public Function Li_76_1(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim Eck(0 To 15) As TypeDefs.Vector
        Dim Type76Dims1 As TypeStructs.TYPE761
        Dim Bauteilbreite As Double
        Dim Maxl1 As Double
        Dim GebogenesLaschenEnde As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim LoryPV As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim LoryKV As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Type76Dims1 = GlobalDbVar.DimDataDb.LiDB_GetType761(strLiArtikel)

        ' When the sixth character is "6", the lug length comes from the global LiEMass; otherwise
        ' it comes from the table value Lmax.
        If Mid(strLiArtikel, 6, 1) = "6" Then 'Blechtype 1 Synchronklemme
            Maxl1 = LiEMass
        Else
            Maxl1 = Type76Dims1.Lmax
        End If

        Bauteilbreite = LiBreiteEing
        ' Teil 1: eine Ansatzplatte
        Eck(0).x = -Type76Dims1.e : Eck(0).y = -Bauteilbreite / 2 - Type76Dims1.c - Maxl1 : Eck(0).z = -Type76Dims1.a
        ' The xz profile is an angle: a flange a wide and s thick at the top (z 0 to -s), plus an
        ' s-thick leg at x = -e reaching down to z = -a.
        Eck(1) = Eck(0)
        Eck(1).z = Eck(1).z + Type76Dims1.a
        Eck(2) = Eck(1)
        Eck(2).x = Eck(2).x + Type76Dims1.a
        Eck(3) = Eck(2)
        Eck(3).z = Eck(3).z - Type76Dims1.s
        Eck(4) = Eck(3)
        Eck(4).x = Eck(0).x + Type76Dims1.s
        Eck(5) = Eck(4)
        Eck(5).z = Eck(0).z
        Eck(6) = Eck(0)
        Eck(6).y = Eck(6).y + Bauteilbreite / 2 + Type76Dims1.c
        ' Eck(6).y already sits at -Maxl1 and is raised again. The extrusion length is
        ' Bauteilbreite + 2c when Maxl1 < Bauteilbreite/2, otherwise Bauteilbreite/2 + Maxl1 + 2c.
        ' For example, with 200 and c = 10, Maxl1 = 50 gives 220 and Maxl1 = 150 gives 270.
        If Maxl1 < Bauteilbreite / 2 Then
            Eck(6).y = Eck(6).y + Bauteilbreite / 2 + Type76Dims1.c 'Abstand von Bmin/2 zu B/2
        Else
            Eck(6).y = Eck(6).y + Maxl1 + Type76Dims1.c
        End If
        LoryKV = Draw3Dobjects.PlaSurProj(6, Eck, Eck(6).y - Eck(0).y)

        ' Teil 2: Ansatzstück
        Eck(0).x = -Type76Dims1.e + Type76Dims1.a / 2 - Type76Dims1.k5 / 2 : Eck(0).y = -Bauteilbreite / 2 - Maxl1 - Type76Dims1.k2 - 5 : Eck(0).z = 0
        ' The lug profile lies in the yz plane and is extruded k5 along x, centred on the flange
        ' middle at -e + a/2. It starts at y = -Bauteilbreite/2 - Maxl1 - k2 - 5, stands k4 high
        ' for k2, then k3 high out to k1.
        Eck(1) = Eck(0)
        Eck(1).z = Eck(1).z + Type76Dims1.k4
        Eck(2) = Eck(1)
        Eck(2).y += Type76Dims1.k2
        Eck(3) = Eck(2)
        Eck(3).z = Eck(3).z - Type76Dims1.k4 + Type76Dims1.k3
        Eck(4) = Eck(3)
        Eck(4).y = Eck(0).y + Type76Dims1.k1
        Eck(5) = Eck(4)
        Eck(5).z = Eck(0).z
        Eck(6) = Eck(0)
        Eck(6).x = Eck(6).x + Type76Dims1.k5
        LoryPV = Draw3Dobjects.PlaSurProj(6, Eck, Eck(6).x - Eck(0).x)
        GebogenesLaschenEnde = LoryPV.Clone()
        TransformObjFuncs.RotateObjectAboutZ(GebogenesLaschenEnde, System.Math.PI)
        Eck(0).x = -Type76Dims1.e + Type76Dims1.a / 2
        Eck(0).y = -Bauteilbreite / 2 - Maxl1
        Eck(0).z = 0
        TransformObjFuncs.MoveObject(GebogenesLaschenEnde, Eck(0).x, Eck(0).y, Eck(0).z)

        'Montage Ansatzstuecke zur Ansatzplatte
        LoryKV.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, LoryPV)
        LoryKV.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, GebogenesLaschenEnde)
        LoryPV.Dispose()
        GebogenesLaschenEnde.Dispose()

        ' XData für "DRALAVIK"-Teile hinzufügen
        xDataFuncs.AddXdataToLISEGApart(LoryKV, strLiArtikel, , LiBreiteEing)

        Li_76_1 = LoryKV

    End Function

End Module
