''' <summary>
''' Builds a levelling foot: an a-wide plate in the xz plane, extruded s along y, reaching from z =
''' 0 down to -(LiEMass + cd), with a cylinder united along its bottom edge. On manual insertion the
''' global LiEMass is first overwritten with e, so the length then comes from the article.
''' </summary>
Module LiType75 ' Nivellierfuess

    Public Function Li75(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim cd As Double  'Zweitlängste Fusskante
        Dim Eck(0 To 15) As TypeDefs.Vector
        Dim Type75Dims As TypeStructs.TYPE75
        Dim NivellSolid As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim BoltSolid As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing

        Type75Dims = GlobalDbVar.DimDataDb.LiDB_GetType75(strLiArtikel)

        If insertPartManual = True Then
            'Bei manueller Einfügung Bauteillänge vorgeben
            LiEMass = Type75Dims.e

        End If

        ' For example, c = 80 and a = 40 give cd = 60, and with LiEMass = 100 the plate bottom
        ' sits at z = -160.
        cd = Type75Dims.c - Type75Dims.a / 2  'Zweitlängste Kante

        ' Teil 2: Füsse
        Eck(0).x = -Type75Dims.a / 2 : Eck(0).y = -Type75Dims.s / 2 : Eck(0).z = 0
        Eck(1).x = Eck(0).x : Eck(1).y = Eck(0).y : Eck(1).z = -LiEMass - cd
        Eck(2) = Eck(1)
        Eck(2).x = Eck(2).x + Type75Dims.a
        Eck(3) = Eck(0)
        Eck(3).x = Eck(3).x + Type75Dims.a
        Eck(4) = Eck(0)
        Eck(4).y = Eck(0).y + Type75Dims.s

        'Plattensolid (eckigerQuader ohne Loch)
        NivellSolid = Draw3Dobjects.PlaSurProj(4, Eck, Eck(4).y - Eck(0).y)

        ' Teil 3: Zylinder
        Eck(0).x = 0
        Eck(0).y = -Type75Dims.s / 2
        Eck(0).z = -LiEMass - cd
        Eck(1) = Eck(0)
        Eck(1).y = Eck(1).y + Type75Dims.s

        ' The cylinder axis lies at x = 0 on the plate's lower edge and spans the same y range as
        ' the plate.
        BoltSolid = Draw3Dobjects.PlaZyl(Eck(0), Eck(1), Type75Dims.a)

        'Vereinigung
        NivellSolid.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, BoltSolid)
        BoltSolid.Dispose()

        ' XData für "DRALAVIK"-Teile hinzufügen 
        xDataFuncs.AddXdataToLISEGApart(NivellSolid, strLiArtikel)

        Li75 = NivellSolid

    End Function

End Module
