' Builds type 27 solids in two variants, chosen by the fourth character of the article code:
' Li_27_2 for characters below "9", and Li_27_9 otherwise. Both builders read a dimension record,
' start the body at z = 0 and unite more PlaZyl pieces down to z = -GlobalVars.LiEMass, so LiEMass
' fixes the overall length. Li_27_2 overwrites LiEMass from the record's e when insertPartManual
' is set. Li27 attaches xdata, but Li27m does not; in the "9" branch Li27m first copies
' LiBreiteEing into LiEMass.
Imports Autodesk.AutoCAD.DatabaseServices

Module LiType27
  Public Function Li27m(ByVal strLiArtikel As String) As Solid3d
    Dim soli As Solid3d
    'Typ 27 selbstablassend oder 9(verstellbar)
    ' here : check ID 4 to seperate if type27 or type27-9
    If Mid(strLiArtikel, 4, 1) < "9" Then soli = Li_27_2(strLiArtikel) Else GlobalVars.LiEMass = GlobalVars.LiBreiteEing : soli = Li_27_9(strLiArtikel)

    Return soli
  End Function
  Public Function Li27(ByVal strLiArtikel As String) As Solid3d
    Dim soli As Solid3d
    'Typ 27 selbstablassend oder 9(verstellbar)
    If Mid(strLiArtikel, 4, 1) < "9" Then
      soli = Li_27_2(strLiArtikel)
      ' The non-adjustable variant passes -99999 as the first value, while the "9" branch passes
      ' LiEMass.
      AddXdataToLISEGApart(soli, strLiArtikel, -99999, -99999, -99999)
    Else
      soli = Li_27_9(strLiArtikel)
      AddXdataToLISEGApart(soli, strLiArtikel, GlobalVars.LiEMass, -99999, -99999)
    End If
    Return soli
  End Function

  Public Function Li_27_2(ByVal strLiArtikel As String) As Solid3d
    Dim Vect(7) As Vector
    Dim soli, sol1 As Solid3d
    Dim LType27_2 As TypeStructs.TYPE27_2
    Dim Lx As Double

    soli = Nothing
    sol1 = Nothing

    LType27_2 = GlobalDbVar.DimDataDb.LiDB_GetType27_2(strLiArtikel)
    If GlobalVars.insertPartManual Then GlobalVars.LiEMass = LType27_2.e

    ' Lx is the middle length left after h, c and f1. For example, LiEMass 500, h 40, c 30 and f1
    ' 20 give Lx 410.
    Lx = GlobalVars.LiEMass - LType27_2.h - LType27_2.c - LType27_2.f1

    'zuerst die Zapfen
    Vect(0).x = 0.0 : Vect(0).y = -LType27_2.s / 2 : Vect(0).z = 0
    Vect(1) = Vect(0) : Vect(1).y = Vect(0).y + LType27_2.s

    soli = PlaZyl(Vect(0), Vect(1), LType27_2.r * 2)

    Vect(0).x = 0.0 : Vect(0).y = 0.0 : Vect(0).z = -LType27_2.r                    'Zylinder D1/2 + C
    Vect(1) = Vect(0) : Vect(1).z = -LType27_2.c

    sol1 = PlaZyl(Vect(0), Vect(1), LType27_2.D1)
    soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
    sol1.Dispose()

    Vect(0).x = 0.0 : Vect(0).y = 0.0 : Vect(0).z = -LType27_2.c                    'Zylinder D2 + mittelteil
    Vect(1) = Vect(0) : Vect(1).z = Vect(1).z - Lx

    sol1 = PlaZyl(Vect(0), Vect(1), LType27_2.D2)
    soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
    sol1.Dispose()

    Vect(0).x = 0.0 : Vect(0).y = 0.0 : Vect(0).z = -LType27_2.c - Lx              'Zylinder d3
    Vect(1) = Vect(0) : Vect(1).z = Vect(1).z - LType27_2.h

    sol1 = PlaZyl(Vect(0), Vect(1), LType27_2.d3)
    soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
    sol1.Dispose()

    ' The lower D1 piece mirrors the upper one and runs from -LiEMass + c down to -LiEMass + r.
    Vect(0).x = 0.0 : Vect(0).y = 0.0 : Vect(0).z = -GlobalVars.LiEMass + LType27_2.c 'Zylinder D1 unten testen
    Vect(1) = Vect(0) : Vect(1).z = Vect(0).z - LType27_2.c + LType27_2.r

    sol1 = PlaZyl(Vect(0), Vect(1), LType27_2.D1)
    soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
    sol1.Dispose()

    'Zapfen unten
    Vect(0).x = 0.0 : Vect(0).y = -LType27_2.s / 2 : Vect(0).z = -GlobalVars.LiEMass
    Vect(1) = Vect(0) : Vect(1).y = Vect(0).y + LType27_2.s                         'Zylinder mit Radius R als Vertikalen Kasten
    sol1 = PlaZyl(Vect(0), Vect(1), LType27_2.r * 2)

    soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
    sol1.Dispose()

    Return soli

  End Function
  Public Function Li_27_9(ByVal strLiArtikel As String) As Solid3d
    Dim Vect(7) As Vector
    Dim soli, sol1 As Solid3d
    Dim LType27_9 As TypeStructs.TYPE27_9

    soli = Nothing
    sol1 = Nothing

    LType27_9 = GlobalDbVar.DimDataDb.LiDB_GetType27_9(strLiArtikel)

    Vect(0).x = 0.0 : Vect(0).y = 0.0 : Vect(0).z = 0                                'D2
    Vect(1) = Vect(0) : Vect(1).z = -GlobalVars.LiEMass + LType27_9.c
    soli = PlaZyl(Vect(0), Vect(1), LType27_9.D2)

    Vect(0).x = 0.0 : Vect(0).y = 0.0 : Vect(0).z = -GlobalVars.LiEMass + LType27_9.c 'Zylinder D1 unten testen
    Vect(1) = Vect(0) : Vect(1).z = Vect(0).z - LType27_9.c + LType27_9.r

    sol1 = PlaZyl(Vect(0), Vect(1), LType27_9.D1)
    soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
    sol1.Dispose()

    'Zapfen unten
    Vect(0).x = 0.0 : Vect(0).y = -LType27_9.s / 2 : Vect(0).z = -GlobalVars.LiEMass
    Vect(1) = Vect(0) : Vect(1).y = Vect(0).y + LType27_9.s                         'Zylinder mit Radius R als Vertikalen Kasten
    sol1 = PlaZyl(Vect(0), Vect(1), LType27_9.r * 2)

    soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
    sol1.Dispose()
    Return soli
  End Function
End Module
