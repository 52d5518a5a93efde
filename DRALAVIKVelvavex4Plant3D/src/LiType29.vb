' Builds type 29 solids, choosing by characters 4 to 6 of the article code: "915" builds Li29_verl
' and anything else builds Li29_Federstütze. Li29_verl stacks a square plate, a cylinder and a
' second plate up to Math.Abs(LiEMass). Li29_Federstütze stacks a plate, a cylinder of length LA
' and further cylinders that end at LiEMass. Each builder may write GlobalVars.LiEMass from its
' record, and the xdata call runs afterwards, so it records the value left by the build.
Imports Autodesk.AutoCAD.DatabaseServices

Module LiType29
Public Function Li29(ByVal strLiArtikel As String) As Solid3d
Dim Vect(9) As Vector
Dim soli As Solid3d
'Typ29-9 Federbein verstellbar
'Typ29 Federstütze 20 Feder
  If Mid(strLiArtikel, 4, 3) = "915" Then soli = Li29_verl(strLiArtikel): AddXdataToLISEGApart(soli, strLiArtikel, GlobalVars.LiEMass, -99999, -99999) Else soli = Li29_Federstütze(strLiArtikel) : AddXdataToLISEGApart(soli, strLiArtikel, GlobalVars.LiEMass, -99999, -99999)
  Return soli
End Function

Public Function Li29_verl(ByVal strLiArtikel As String) As Solid3d
Dim Vect(7) As Vector
Dim soli, sol1 As Solid3d
Dim LType29_9 As TypeStructs.TYPE29_9

soli = Nothing
sol1 = Nothing

LType29_9 = GlobalDbVar.Dimdatadb.LiDB_GetType29_9(strLiArtikel)

    If GlobalVars.insertPartManual = True Then GlobalVars.LiEMass = LType29_9.e

    Vect(0).x = 0.0 : Vect(0).y = 0.0 : Vect(0).z = LType29_9.s                        'Zylinder oben
    Vect(1).x = 0.0                                                                     'z1
    Vect(1).y = 0.0 : Vect(1).z = Math.Abs(GlobalVars.LiEMass) - LType29_9.s

    soli = PlaZyl(Vect(0), Vect(1), LType29_9.A)

    Vect(0).x = -LType29_9.B / 2 : Vect(0).y = -LType29_9.B / 2 : Vect(0).z = 0.0         'Quader B x B
    Vect(1) = Vect(0) : Vect(1).x = Vect(0).x + LType29_9.B
    Vect(2) = Vect(1) : Vect(2).y = Vect(1).y + LType29_9.B
    Vect(3) = Vect(0) : Vect(3).y = Vect(0).y + LType29_9.B
    Vect(4) = Vect(0) : Vect(4).z = Vect(0).z + LType29_9.s

    sol1 = PlaSurProj(4, Vect, (Vect(4).z - Vect(0).z))
    soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
    sol1.Dispose()

    ' Only z is rewritten here. Vect(0) to Vect(3) keep their square corners, so the bottom plate
    ' is the same B by B square moved to Math.Abs(LiEMass) - s.
    Vect(0).z = Math.Abs(GlobalVars.LiEMass) - LType29_9.s                             'Quader unten
    Vect(1).z = Vect(0).z : Vect(2).z = Vect(0).z : Vect(3).z = Vect(0).z
    Vect(4).z = Vect(0).z + LType29_9.s

    sol1 = PlaSurProj(4, Vect, (Vect(4).z - Vect(0).z))
    soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
    sol1.Dispose()
    Return soli
End Function
Public Function Li29_Federstütze(ByVal strLiArtikel As String) As Solid3d
Dim Vect(4) As Vector
Dim soli, sol1 As Solid3d

sol1 = Nothing : soli = Nothing

Dim LType29 As TypeStructs.TYPE29
LType29 = GlobalDbVar.Dimdatadb.LiDB_GetType29(strLiArtikel)
  ' Here the record's E is used only when LiEMass is exactly 0, not when insertPartManual is set.
  If GlobalVars.LiEMass = 0.0 Then GlobalVars.LiEMass = LType29.E

    Vect(0).x = LType29.B / 2 : Vect(0).y = LType29.B / 2 : Vect(0).z = 0.0                     'Quader B x B
    Vect(1) = Vect(0) : Vect(1).x = -Vect(1).x
    Vect(2) = Vect(1) : Vect(2).y = -Vect(2).y
    Vect(3) = Vect(2) : Vect(3).x = -Vect(3).x

    soli = PlaSurProj(4, Vect, LType29.s)
                                                                                        'Zylinder oben
    Vect(0).x = 0.0 : Vect(0).y = 0.0 : Vect(0).z = LType29.s
    Vect(1).x = 0.0                                                                     'z1
    Vect(1).y = 0.0 : Vect(1).z = LType29.s + LType29.LA

    sol1 = PlaZyl(Vect(0), Vect(1), LType29.A)

    soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
    sol1.Dispose()

    ' These cylinders all start at z = s. The optional d2 piece, which is skipped when d2 is zero
    ' or negative, ends at LiEMass - F. The d1 piece ends at LiEMass - t, and the D piece covers
    ' the last t up to LiEMass.
    If LType29.d2 > 0.0 Then
        Vect(1).z = GlobalVars.LiEMass - LType29.F
        sol1 = PlaZyl(Vect(0), Vect(1), LType29.d2)
        soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
        sol1.Dispose()
    End If

    Vect(1).z = GlobalVars.LiEMass - LType29.t
    sol1 = PlaZyl(Vect(0), Vect(1), LType29.d1)
    soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
    sol1.Dispose()

    Vect(0).z = GlobalVars.LiEMass - LType29.t : Vect(1).z = GlobalVars.LiEMass
    sol1 = PlaZyl(Vect(0), Vect(1), LType29.D)
    soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
    sol1.Dispose()

    Return soli

End Function
End Module
