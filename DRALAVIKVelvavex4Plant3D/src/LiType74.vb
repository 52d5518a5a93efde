''' <summary>
''' Builds a square foot block: an a by a outline centred on the origin, extruded by the article's e
''' dimension, then tagged with XData.
''' </summary>
Module LiType74 'Quaderfuss Q74

    Public Function Li74(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim Eck(0 To 15) As TypeDefs.Vector
        Dim Type74Dims As TypeStructs.TYPE74
        Dim QuaderSolid As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Type74Dims = GlobalDbVar.DimDataDb.LiDB_GetType74(strLiArtikel)

        Eck(0).x = -Type74Dims.a / 2
        Eck(0).y = -Type74Dims.a / 2
        Eck(0).z = 0
        Eck(1) = Eck(0)
        Eck(1).x = Eck(0).x + Type74Dims.a
        Eck(2) = Eck(1)
        Eck(2).y = Eck(2).y + Type74Dims.a
        Eck(3) = Eck(2)
        Eck(3).x = Eck(0).x
        Eck(4) = Eck(0)
        Eck(4).z = Eck(0).z + Type74Dims.e
        ' Eck(4) differs from Eck(0) only in z, so the height passed is e; Eck(5) onward stay
        ' unused.
        QuaderSolid = Draw3Dobjects.PlaSurProj(4, Eck, Eck(4).z - Eck(0).z)


        ' XData für "DRALAVIK"-Teile hinzufügen 
        xDataFuncs.AddXdataToLISEGApart(QuaderSolid, strLiArtikel)

        Li74 = QuaderSolid

    End Function

End Module
