Imports Autodesk.AutoCAD.DatabaseServices
Imports DRALAVIK.Velvavex4Plant3D.GlobalDbVar
Imports DRALAVIK.Velvavex4Plant3D.GlobalVars
Imports DRALAVIK.Velvavex4Plant3D.TransformObjFuncs
Imports DRALAVIK.Velvavex4Plant3D.xDataFuncs
Imports DRALAVIK.Velvavex4Plant3D.TypeDefs
Imports DRALAVIK.Velvavex4Plant3D.Draw2dFuncs
Imports DRALAVIK.Velvavex4Plant3D.Draw3Dobjects
Imports DRALAVIK.Velvavex4Plant3D.TypeStructs

''' <summary>
''' Rail profile: a channel B wide and c high with walls t thick, open at the bottom, its top face
''' at z = 0, running along X. Li60 and Li61 leave in typ77anz and typ77dis how many rails their
''' clamp needs and the clear gap between them.
''' </summary>
Module LiType77
    '*****Hochbahnprofil***************************
    Function Li77(ByVal strLiArtikel As String) As Solid3d
        '***************************************
        Dim LiObj(15) As Vector
        Dim Profil As Solid3d = Nothing
        Dim Profil_2 As Solid3d = Nothing
        Dim Laenge, yMitte As Double
        Dim anz, k As Integer
        Dim typ77 As TYPE77

        typ77 = DimDataDb.LiDB_GetType77(strLiArtikel)

        ' Without an entered length the catalogue length LG_intern is used.
        Laenge = LiBreiteEing
        If Laenge <= 0 Then Laenge = typ77.LG_intern
        ' typ77anz is 0 when no clamp was built before, as for a manual insert: one rail.
        anz = typ77anz
        If anz < 1 Then anz = 1

        For k = 0 To anz - 1
            ' The rails are centred on y = 0 with typ77dis clear between neighbours. For example,
            ' two rails 100 wide with a gap of 40 are centred at y = ±70.
            yMitte = (k - (anz - 1) / 2) * (typ77.B + typ77dis)
            LiObj(0).x = -Laenge / 2
            LiObj(0).y = yMitte - typ77.B / 2
            LiObj(0).z = 0
            LiObj(1) = LiObj(0) : LiObj(1).y = yMitte + typ77.B / 2
            LiObj(2) = LiObj(1) : LiObj(2).z = -typ77.c
            LiObj(3) = LiObj(2) : LiObj(3).y = LiObj(2).y - typ77.t
            LiObj(4) = LiObj(3) : LiObj(4).z = -typ77.t
            LiObj(5) = LiObj(4) : LiObj(5).y = LiObj(0).y + typ77.t
            LiObj(6) = LiObj(5) : LiObj(6).z = -typ77.c
            LiObj(7) = LiObj(6) : LiObj(7).y = LiObj(0).y

            ' Extruded Laenge along X.
            Profil_2 = PlaSurProj(8, LiObj, Laenge)
            If Profil Is Nothing Then
                Profil = Profil_2
            Else
                Profil.BooleanOperation(BooleanOperationType.BoolUnite, Profil_2)
                Profil_2.Dispose()
            End If
        Next

        xDataFuncs.AddXdataToLISEGApart(Profil, strLiArtikel, -99999, Laenge, -99999)
        Li77 = Profil
    End Function
End Module
