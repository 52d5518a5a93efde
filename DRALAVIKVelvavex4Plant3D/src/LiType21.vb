''' <summary>
''' Builds part item 21 as two coaxial cylinders along Z and attaches xdata with LiEMass. The first
''' has size a and runs from Z=x down to x−B−h; the second has size a/2 and runs from there to
''' −x−LiEMass.
''' </summary>
Module LiType21
    ' Evaluation structure of partitem 21
    ' Insert partitem 21
    Public Function Li21(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim ptPlaSur(7) As TypeDefs.Vector
        Dim solTmp As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim solLiteil As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim typ21Dims As TypeStructs.TYPE21 = DimDataDb.LiDB_GetType21(strLiArtikel)

        ptPlaSur(0).X = 0
        ptPlaSur(0).Y = 0
        ptPlaSur(0).Z = 0

        ptPlaSur(0).Z = typ21Dims.x
        ptPlaSur(1) = ptPlaSur(0)
        ptPlaSur(1).Z = typ21Dims.x - typ21Dims.B - typ21Dims.h

        solTmp = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), typ21Dims.a), Autodesk.AutoCAD.DatabaseServices.Solid3d)

        ' Example: x=10, B=20, h=30, LiEMass=200 give the first cylinder from 10 to −40 and the
        ' second from −40 to −210.
        ptPlaSur(0).Z = typ21Dims.x - typ21Dims.B - typ21Dims.h
        ptPlaSur(1) = ptPlaSur(0)
        ptPlaSur(1).Z = -typ21Dims.x - LiEMass

        solLiteil = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), typ21Dims.a / 2), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        solTmp.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solLiteil)
        solLiteil.Dispose()

        Call xDataFuncs.AddXdataToLISEGApart(solTmp, strLiArtikel, LiEMass, -99999, -99999)

        Li21 = solTmp

    End Function

End Module
