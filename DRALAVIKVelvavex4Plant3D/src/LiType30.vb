' Builds the type 30 solid between z = 0 and z = -GlobalVars.LiEMass. Each end has a horizontal
' PlaZyl body of width SG and size r * 2, next to a prism that narrows from 2r to c over height F.
' Between the ends sit a cylinder of size d and length a, and a cylinder of size B. LiEMass is not
' read from the record here, so its current value sets the length and goes into the xdata.
Imports Autodesk.AutoCAD.DatabaseServices

Module LiType30
Public Function Li30(ByVal strLiArtikel As String) As Solid3d
Dim Vect(7) As Vector
Dim soli, sol1 As Solid3d
Dim LType30 As TypeStructs.TYPE30

soli = Nothing
sol1 = Nothing

LType30 = GlobalDbVar.Dimdatadb.LiDB_GetType30(strLiArtikel)

    Vect(0).x = 0.0 : Vect(0).y = -LType30.SG / 2 : Vect(0).z = 0
    Vect(1) = Vect(0) : Vect(1).y = Vect(1).y + LType30.SG

    soli = PlaZyl(Vect(0), Vect(1), LType30.r * 2)

                                                                                        'Spitzdach 1
    Vect(0).x = -LType30.r : Vect(0).y = -LType30.SG / 2 : Vect(0).z = 0                'P1 ist 0/0 und P3 ist 0/SG
    ' The profile narrows from the full width 2r at the end body to c at depth F. Vect(4) is
    ' Vect(0) moved by SG in y, the same SG passed as the extrusion depth.
    Vect(1).x = -LType30.c / 2 : Vect(1).y = Vect(0).y : Vect(1).z = -LType30.F
    Vect(2) = Vect(1) : Vect(2).x = Vect(2).x + LType30.c
    Vect(3) = Vect(0) : Vect(3).x = Vect(3).x + LType30.r * 2
    Vect(4) = Vect(0) : Vect(4).y = Vect(4).y + LType30.SG

    sol1 = PlaSurProj(4, Vect, LType30.SG)
    soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
    sol1.Dispose()

    Vect(0).x = 0.0 : Vect(0).y = 0.0 : Vect(0).z = -LType30.F
    Vect(1) = Vect(0) : Vect(1).z = Vect(1).z - LType30.a

    sol1 = PlaZyl(Vect(0), Vect(1), LType30.d)
    soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
    sol1.Dispose()

    Vect(0).x = 0.0 : Vect(0).y = 0.0 : Vect(0).z = -LType30.F - LType30.a
    ' The B cylinder stops F above the bottom. For example, LiEMass 600, F 50 and a 80 make it run
    ' from -130 to -550.
    Vect(1) = Vect(0) : Vect(1).z = -GlobalVars.LiEMass + LType30.F
    sol1 = PlaZyl(Vect(0), Vect(1), LType30.B)
    soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
    sol1.Dispose()

                                                                                        'Spitzdach 2
    Vect(0).x = -LType30.r : Vect(0).y = -LType30.SG / 2 : Vect(0).z = -GlobalVars.LiEMass  'P1 ist 0/0 und P3 ist SG
    Vect(1).x = -LType30.c / 2 : Vect(1).y = Vect(0).y : Vect(1).z = Vect(0).z + LType30.F
    Vect(2) = Vect(1) : Vect(2).x = Vect(2).x + LType30.c
    Vect(3) = Vect(0) : Vect(3).x = Vect(3).x + LType30.r * 2
    Vect(4) = Vect(0) : Vect(4).y = Vect(4).y + LType30.SG

    sol1 = PlaSurProj(4, Vect, LType30.SG)
    soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
    sol1.Dispose()

    Vect(0).x = 0.0 : Vect(0).y = -LType30.SG / 2 : Vect(0).z = -GlobalVars.LiEMass
    Vect(1) = Vect(0) : Vect(1).y = Vect(1).y + LType30.SG

    sol1 = PlaZyl(Vect(0), Vect(1), LType30.r * 2)
    soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
    sol1.Dispose()

    AddXdataToLISEGApart(soli, strLiArtikel, GlobalVars.LiEMass, -99999, -99999)

    Return soli
End Function
End Module
