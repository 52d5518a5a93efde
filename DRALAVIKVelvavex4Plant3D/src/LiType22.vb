''' <summary>
''' Builds part item 22 from a block, a cross cylinder and two coaxial cylinders, and attaches xdata
''' with LiEMass. The block is a 2r by SG rectangle at Z=−c, extruded by c. The cross cylinder has
''' size 2r and runs across Y through the origin. Down the Z axis, a size-a cylinder of length h is
''' followed by a size 2·D2 cylinder reaching −x−LiEMass.
''' </summary>
Module LiType22
    '####################################################################################################
    ' Evaluation of structure of partitem 22
    ' Insert partitem 22
    Public Function Li22(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim ptPlaSur(7) As TypeDefs.Vector
        Dim solsur1 As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim solsur_La As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing

        Dim typ22Dims As TypeStructs.TYPE22 = DimDataDb.LiDB_GetType22(strLiArtikel)

        ' Points 0 to 3 are the corners of a rectangle X=±r, Y=±SG/2 at Z=−c, matching the width
        ' 2r and the length SG of the cross cylinder added next.
        ptPlaSur(0).X = -typ22Dims.r
        ptPlaSur(0).Y = -typ22Dims.SG / 2
        ptPlaSur(0).Z = -typ22Dims.c
        ptPlaSur(1) = ptPlaSur(0)
        ptPlaSur(1).X = ptPlaSur(1).X + 2 * typ22Dims.r
        ptPlaSur(2) = ptPlaSur(1)
        ptPlaSur(2).Y = ptPlaSur(2).Y + typ22Dims.SG
        ptPlaSur(3) = ptPlaSur(0)
        ptPlaSur(3).Y = ptPlaSur(3).Y + typ22Dims.SG
        ptPlaSur(4) = ptPlaSur(0)
        ptPlaSur(4).Z = ptPlaSur(0).Z + typ22Dims.c
        solsur1 = CType(PlaSurProj(4, ptPlaSur, typ22Dims.c), Autodesk.AutoCAD.DatabaseServices.Solid3d)                              ' durch walzen

        ptPlaSur(0).X = 0
        ptPlaSur(0).Y = -typ22Dims.SG / 2
        ptPlaSur(0).Z = 0
        ptPlaSur(1).X = 0
        ptPlaSur(1).Y = typ22Dims.SG / 2
        ptPlaSur(1).Z = 0
        solsur_La = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), typ22Dims.r * 2), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        solsur1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solsur_La)
        solsur_La.Dispose()

        ptPlaSur(0).X = 0
        ptPlaSur(0).Y = 0
        ptPlaSur(0).Z = -typ22Dims.c
        ptPlaSur(1).X = 0
        ptPlaSur(1).Y = 0
        ' The size-a cylinder spans Z=−c to −c−h, and the next one starts at −c−h, so each piece
        ' begins where the previous one ends. Example: c=10, h=25, x=5, LiEMass=150 give −10 to
        ' −35 and then −35 to −155.
        ptPlaSur(1).Z = -typ22Dims.h - typ22Dims.c
        solsur_La = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), typ22Dims.a), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        solsur1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solsur_La)
        solsur_La.Dispose()

        ptPlaSur(0).X = 0
        ptPlaSur(0).Y = 0
        ptPlaSur(0).Z = -typ22Dims.c - typ22Dims.h
        ptPlaSur(1).X = 0
        ptPlaSur(1).Y = 0
        ptPlaSur(1).Z = -typ22Dims.x - LiEMass
        solsur_La = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), typ22Dims.D2 * 2), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        solsur1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solsur_La)
        solsur_La.Dispose()

        Call xDataFuncs.AddXdataToLISEGApart(solsur1, strLiArtikel, LiEMass, -99999, -99999)

        Li22 = solsur1
    End Function
End Module
