''' <summary>
''' Builds a square block: a B by B outline centred on the origin, extruded by the article's a
''' dimension, then tagged with XData.
''' </summary>
Module LiType72 ' Stahlsäule H72

    Public Function Li72(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim Eck(0 To 15) As TypeDefs.Vector
        Dim Type72Dims As TypeStructs.TYPE72
        Dim QuaderSolid As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Type72Dims = GlobalDbVar.DimDataDb.LiDB_GetType72(strLiArtikel)

        Eck(0).x = -Type72Dims.B / 2
        Eck(0).y = -Type72Dims.B / 2
        Eck(0).z = 0
        Eck(1) = Eck(0)
        Eck(1).x = Eck(0).x + Type72Dims.B
        Eck(2) = Eck(1)
        Eck(2).y = Eck(2).y + Type72Dims.B
        Eck(3) = Eck(2)
        Eck(3).x = Eck(0).x
        Eck(4) = Eck(0)
        Eck(4).z = Eck(0).z + Type72Dims.a
        ' Eck(4) differs from Eck(0) only in z, so the extrusion height passed is exactly a.
        QuaderSolid = Draw3Dobjects.PlaSurProj(4, Eck, Eck(4).z - Eck(0).z)

        ' XData für "DRALAVIK"-Teile hinzufügen 
        xDataFuncs.AddXdataToLISEGApart(QuaderSolid, strLiArtikel)

        Li72 = QuaderSolid

    End Function

End Module
