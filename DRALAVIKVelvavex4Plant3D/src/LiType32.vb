' Builds the type 32 solid. Each end piece is a closed profile of three lines and a half arc of
' radius r in the XZ plane, extruded by SG through PlaSurProjFromFaceDef. Cylinders of size D1 and
' d3 join the two end pieces. The arcs are centred at z = 0 and z = -GlobalVars.LiEMass, and
' LiEMass is taken from the record's e when insertPartManual is set.
Imports Autodesk.AutoCAD.DatabaseServices

Module LiType32
Public Function Li32(ByVal strLiArtikel As String) As Solid3d
  Dim LType32 As TypeStructs.TYPE32
  'Typ 32
 
  Dim LiCenter1(2), LiCenter2(2), LiNormVect(2), LiArray(3, 3), LiArray1(3, 3) As Double
  Dim Vect(12) As Vector
  Dim EntArray(3) As Entity
  Dim soli As Solid3d = Nothing
  Dim sol1 As Solid3d = Nothing

  LType32 = GlobalDbVar.DimDataDb.LiDB_GetType32(strLiArtikel)
  If GlobalVars.insertPartManual Then GlobalVars.LiEMass = LType32.e

  'Quader LG
  Vect(0).x = -LType32.r : Vect(0).y = -LType32.SG / 2 : Vect(0).z = -LType32.k                         'P0
  Vect(1) = Vect(0) : Vect(1).z = Vect(1).z + LType32.k                          'P1
  Vect(2) = Vect(1) : Vect(2).x = LType32.r                                           'P2
  Vect(3) = Vect(0) : Vect(3).x = LType32.r

  Vect(4) = Vect(0)
  Vect(10).x = 0.0 : Vect(10).y = -LType32.SG / 2 : Vect(10).z = 0.0
  EntArray(0) = CreateLine(Vect(0), Vect(1), "X")
  ' The arc from 0 to π closes the rectangle that runs from z = -k to 0. The bottom piece uses π
  ' to 2π, so its arc bulges the other way.
  EntArray(1) = CreateArc(Vect(10), LType32.r, 0.0, Math.PI, "Y")
  EntArray(2) = CreateLine(Vect(2), Vect(3), "X")
  EntArray(3) = CreateLine(Vect(3), Vect(4), "X")
  soli = PlaSurProjFromFaceDef(EntArray, LType32.SG, "XZ")

  Vect(0).x = 0.0 : Vect(0).y = 0.0 : Vect(0).z = -LType32.k                                      'Zylinder D1  P0 und 1    z1 - H1
  Vect(1) = Vect(0) : Vect(1).z = Vect(1).z - LType32.H1
  sol1 = PlaZyl(Vect(0), Vect(1), LType32.D1)
  soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
  sol1.Dispose()

  ' The d3 cylinder starts where D1 ended, at -k - H1, and stops k1 above -LiEMass. For example,
  ' LiEMass 400, k 20, H1 60 and k1 25 give -80 to -375.
  Vect(0) = Vect(1) : Vect(1).z = -GlobalVars.LiEMass + LType32.k1                    'Zylinder d3   z1 - k1
  sol1 = PlaZyl(Vect(0), Vect(1), LType32.d3)
  soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
  sol1.Dispose()

  ' Vect(1).z still holds -LiEMass + k1, so the lower rectangle spans from there down to -LiEMass.
  Vect(0).x = -LType32.r : Vect(0).y = -LType32.SG / 2 : Vect(0).z = Vect(1).z                   'Quader NG
  Vect(1) = Vect(0) : Vect(1).z = Vect(1).z - LType32.k1                       'P1
  Vect(2) = Vect(1) : Vect(2).x = LType32.r                                           'P2
  Vect(3) = Vect(0) : Vect(3).x = LType32.r
  Vect(4) = Vect(0)
  Vect(10).x = 0.0 : Vect(10).y = -LType32.SG / 2 : Vect(10).z = -GlobalVars.LiEMass
  EntArray(0) = CreateLine(Vect(0), Vect(1), "X")
  EntArray(1) = CreateArc(Vect(10), LType32.r, Math.PI, 2 * Math.PI, "Y")
  EntArray(2) = CreateLine(Vect(2), Vect(3), "X")
  EntArray(3) = CreateLine(Vect(3), Vect(4), "X")
  sol1 = PlaSurProjFromFaceDef(EntArray, LType32.SG, "XZ")

  soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
  sol1.Dispose()

  AddXdataToLISEGApart(soli, strLiArtikel, GlobalVars.LiEMass, -99999, -99999)

  Return soli
End Function

End Module
