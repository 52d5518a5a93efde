' Builds a foot solid by uniting pieces onto an a by a square block of height -c: two rectangular
' bosses on opposite sides, two short cylinders along y, and a round spindle along y at depth e.
' Each extra piece is united into the block and disposed right away, so Quader is the only solid
' left to tag with XData and return.
Imports Autodesk
Imports Autodesk.AutoCAD.Runtime

Module LiType73

    Public Function Li73(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim X(0 To 15) As TypeDefs.Vector
        Dim Type73Dims As TypeStructs.TYPE73
        Dim Quader As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim SingleSolid As Autodesk.AutoCAD.DatabaseServices.Entity
        Dim i As Integer

        Type73Dims = GlobalDbVar.DimDataDb.LiDB_GetType73(strLiArtikel)

        ' Quaderfuß
        X(0).x = -Type73Dims.a / 2 : X(0).y = -Type73Dims.a / 2 : X(0).z = 0
        X(1) = X(0) : X(1).x += Type73Dims.a
        X(2) = X(1) : X(2).y += Type73Dims.a
        X(3) = X(2) : X(3).x = X(0).x
        X(4) = X(0) : X(4).z = X(0).z - Type73Dims.c
        ' The height passed is X(4).z - X(0).z, which is -c here; the pieces that follow start at
        ' z = -c and go down to z = -e.
        Quader = Draw3Dobjects.PlaSurProj(4, X, X(4).z - X(0).z)

        ' Gewindebuchse
        X(0).x = -Type73Dims.k / 2 : X(0).y = -(Type73Dims.h) / 2 : X(0).z = -Type73Dims.c
        X(1) = X(0) : X(1).y += (Type73Dims.F / 2 + 2)
        X(2) = X(1) : X(2).x += Type73Dims.k
        X(3) = X(2) : X(3).y = X(0).y
        X(4) = X(0) : X(4).z = X(0).z - (Type73Dims.e - Type73Dims.c)

        'X Richtung
        For i = 0 To 1
            SingleSolid = Draw3Dobjects.PlaSurProj(4, X, X(4).z - X(0).z)
            ' The first pass keeps the boss on the negative-y side; the second turns a fresh copy
            ' by π about Z to make its opposite.
            TransformObjFuncs.RotateObjectAboutZ(SingleSolid, i * Math.PI)

            Quader.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, SingleSolid)
            SingleSolid.Dispose()
        Next



        'Y Richtung
        X(0).x = 0 : X(0).y = -Type73Dims.h / 2 : X(0).z = -Type73Dims.e
        X(1) = X(0) : X(1).y = -Type73Dims.F / 2
        For i = 0 To 1
            ' Each cylinder runs along y from -h/2 to -F/2 at z = -e, and the second pass turns a
            ' copy by π.
            SingleSolid = Draw3Dobjects.PlaZyl(X(0), X(1), Type73Dims.k)
            TransformObjFuncs.RotateObjectAboutZ(SingleSolid, i * Math.PI)

            Quader.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, SingleSolid)
            SingleSolid.Dispose()
        Next

        'runde Spindel
        X(0).x = 0 : X(0).y = -Type73Dims.g / 2 : X(0).z = -Type73Dims.e
        X(1) = X(0) : X(1).y = Type73Dims.g / 2


        SingleSolid = Draw3Dobjects.PlaZyl(X(0), X(1), Type73Dims.D1)
        Quader.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, SingleSolid)
        SingleSolid.Dispose()


        ' XData für "DRALAVIK"-Teile hinzufügen 
        xDataFuncs.AddXdataToLISEGApart(Quader, strLiArtikel)

        Li73 = Quader


    End Function


End Module
