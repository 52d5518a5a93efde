''' <summary>
''' Builds a cylinder that runs from the origin down the z axis by the global LiEMass and is sized
''' by D2 from the dimension database, then tags it with XData that includes LiEMass.
''' </summary>
Module LiType65 'Skalengestell GS

    Public Function Li65(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim Eck(0 To 7) As TypeDefs.Vector
        Dim Type65Dims As TypeStructs.TYPE65
        Dim ZylSolid As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Type65Dims = GlobalDbVar.DimDataDb.LiDB_GetType65(strLiArtikel)

        ' Skalahöhe um Loch = LiEMass
        Eck(0).x = 0
        Eck(0).y = 0
        Eck(0).z = 0
        Eck(1) = Eck(0)
        Eck(1).z = -GlobalVars.LiEMass
        ZylSolid = Draw3Dobjects.PlaZyl(Eck(0), Eck(1), Type65Dims.D2)

        ' XData für "DRALAVIK"-Teile hinzufügen
        xDataFuncs.AddXdataToLISEGApart(ZylSolid, strLiArtikel, GlobalVars.LiEMass)

        Li65 = ZylSolid

    End Function

End Module
