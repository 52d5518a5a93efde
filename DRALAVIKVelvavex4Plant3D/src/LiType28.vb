' Builds the type 28 solid from three parts united into one body: a cylinder of size d between z =
' GlobalVars.LiEMass and z = h, a cylinder of size A from h to s, and a B by B square plate of
' height s at the origin. When insertPartManual is set, LiEMass is first taken from the record's
' e.
Imports Autodesk.AutoCAD.DatabaseServices

Module LiType28
Public Function Li28(ByVal strLiArtikel As String) As Solid3d
Dim Vect(7) As Vector
Dim soli, sol1 As Solid3d
Dim LType28 As TypeStructs.TYPE28

soli = Nothing
sol1 = Nothing

LType28 = GlobalDbVar.Dimdatadb.LiDB_GetType28(strLiArtikel)
   If GlobalVars.insertPartManual = True Then GlobalVars.LiEMass = LType28.e

    Vect(0).x = 0.0 : Vect(0).y = 0.0 : Vect(0).z = GlobalVars.LiEMass                        'Zylinder d fest
    Vect(1).x = 0.0                                                                     'z1
    Vect(1).y = 0.0 : Vect(1).z = LType28.h

    soli = PlaZyl(Vect(0), Vect(1), LType28.d)

    Vect(0).x = 0.0 : Vect(0).y = 0.0 : Vect(0).z = LType28.h                          'Zylinder A
    Vect(1).x = 0.0 : Vect(1).y = 0.0 : Vect(1).z = LType28.s

    sol1 = PlaZyl(Vect(0), Vect(1), LType28.A)

    soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
    sol1.Dispose()

    Vect(0).x = -LType28.B / 2 : Vect(0).y = -LType28.B / 2 : Vect(0).z = 0.0              'Quader B x B
    Vect(1) = Vect(0) : Vect(1).x = Vect(1).x + LType28.B
    Vect(2) = Vect(1) : Vect(2).y = Vect(2).y + LType28.B
    Vect(3) = Vect(2) : Vect(3).x = Vect(0).x
    Vect(4) = Vect(0) : Vect(4).z = Vect(4).z + LType28.s

    ' The extrusion height Vect(4).z - Vect(0).z equals s, because the square lies at z = 0.
    sol1 = PlaSurProj(4, Vect, (Vect(4).z - Vect(0).z))
    soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
    sol1.Dispose()

    AddXdataToLISEGApart(soli, strLiArtikel, -99999, -99999, -99999)

    Return soli
End Function
End Module
