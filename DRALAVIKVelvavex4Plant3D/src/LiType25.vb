' Builds the type 25 solid. Li25 looks up the dimension record for the article and unites two
' coaxial PlaZyl bodies into one. Li25m can also merge that body with a type 72 body, and then
' resets the shared GlobalVars.mZoffset.
Imports Autodesk.AutoCAD.DatabaseServices

Module LiType25
  Public Function Li25m(ByVal strLiArtikel As String) As Solid3d
    Dim soly, soly1 As Solid3d

    soly = Nothing
    soly1 = Nothing

    If GlobalVars.WithType_71_72 Then
      ' The type 72 article code is built from the third character of strLiArtikel, so "2541"
      ' gives "724928".
      soly = LiType72.Li72("72" & Mid(strLiArtikel, 3, 1) & "928")
      soly1 = Li25(strLiArtikel)
      MoveObject(soly1, 0.0, 0.0, 0.0)
      soly.BooleanOperation(BooleanOperationType.BoolUnite, soly1)
      soly1.Dispose()
    Else
      soly = Li25(strLiArtikel)
    End If

    ' mZoffset is cleared after both branches.
    GlobalVars.mZoffset = 0.0
    Return soly
  End Function
  Public Function Li25(ByVal strLiArtikel As String) As Solid3d
    Dim Vect(7) As Vector
    Dim soli, sol1 As Solid3d
    Dim LType25 As TypeStructs.TYPE25
    soli = Nothing
    sol1 = Nothing

    LType25 = GlobalDbVar.DimDataDb.LiDB_GetType25(strLiArtikel)

    Vect(0).x = 0.0 : Vect(0).y = 0.0 : Vect(0).z = LType25.x
    Vect(1).x = 0.0                                                                     'z1
    Vect(1).y = 0.0 : Vect(1).z = LType25.h

    ' The first piece runs from z = LType25.x to h with size A / 3. The next piece runs from h
    ' down to 0 with the full size A.
    soli = PlaZyl(Vect(0), Vect(1), LType25.A / 3)

    Vect(0).x = 0.0 : Vect(0).y = 0.0 : Vect(0).z = LType25.h
    Vect(1).x = 0.0 : Vect(1).y = 0.0 : Vect(1).z = 0
    sol1 = PlaZyl(Vect(0), Vect(1), LType25.A)
    soli.BooleanOperation(BooleanOperationType.BoolUnite, sol1)
    sol1.Dispose()

    AddXdataToLISEGApart(soli, strLiArtikel, GlobalVars.LiEMass, -99999, -99999)
    Return soli
  End Function
End Module
