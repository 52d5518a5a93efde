' Builds the type 26 solid as a single PlaZyl body from z = h down to 0, using size A from the
' dimension record, and attaches xdata that carries GlobalVars.LiEMass.
Imports Autodesk.AutoCAD.DatabaseServices

Module LiType26 
Public Function Li26(ByVal strLiArtikel As String) As Solid3d 
Dim Vect(7) As Vector
Dim soli As Solid3d
Dim LType26 As TypeStructs.TYPE26

LType26 = GlobalDbVar.DimDataDb.LiDB_GetType26(strLiArtikel)

    Vect(0).x = 0.0 : Vect(0).y = 0.0 : Vect(0).z = LType26.h
    Vect(1).x = 0.0                                                                     'z1
    Vect(1).y = 0.0 : Vect(1).z = 0

    soli = PlaZyl(Vect(0), Vect(1), LType26.A)
    AddXdataToLISEGApart(soli, strLiArtikel, GlobalVars.LiEMass, -99999, -99999)
    Return soli
End Function
End Module
