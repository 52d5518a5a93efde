' Builds a holding clamp as a square base plate with one cylinder standing on it, in two variants
' chosen by the article code. Both variants build the same geometry and differ only in which
' dimension record they read. In manual insertion each variant sets LiEMass to the record's Emin
' and reads the pipe diameter from the clamp number before any point is computed. The dispatcher
' tags the finished solid with extended data carrying LiEMass.
Imports Autodesk.AutoCAD.DatabaseServices
Imports DRALAVIK.Velvavex4Plant3D.GlobalDbVar
Imports DRALAVIK.Velvavex4Plant3D.GlobalVars
Imports DRALAVIK.Velvavex4Plant3D.TransformObjFuncs
Imports DRALAVIK.Velvavex4Plant3D.xDataFuncs
Imports DRALAVIK.Velvavex4Plant3D.TypeDefs
Imports DRALAVIK.Velvavex4Plant3D.Draw2dFuncs
Imports DRALAVIK.Velvavex4Plant3D.Draw3Dobjects
Imports DRALAVIK.Velvavex4Plant3D.TypeStructs

Module LiType58
    '*****Halteschelle (Elektrohalteschelle) mit Gelenken und Gewindebolzen durchgehend:
    Function Li58(ByVal strLiArtikel As String) As Solid3d
        '***************************************
        If Mid(strLiArtikel, 6, 1) = "1" Or Mid(strLiArtikel, 6, 1) = "2" Then
            Li58 = Li_58_12(strLiArtikel)
        Else
            Li58 = Li_58_3456(strLiArtikel)
        End If
        xDataFuncs.AddXdataToLISEGApart(Li58, strLiArtikel, LiEMass, -99999, -99999)
    End Function

    '*****Li_58_12 Halteschelle (Elektrohalteschelle) mit Gelenken und Gewindebolzen durchgehend:
    Function Li_58_12(ByVal strLiArtikel As String) As Solid3d
        Dim LiObj(15) As Vector
        Dim New3DSolid As Solid3d = Nothing
        Dim typ58_12 As TYPE58_12
        Dim LiQ As Solid3d = Nothing

        typ58_12 = DimDataDb.LiDB_GetType58_12(strLiArtikel)

        If insertPartManual = True Then
            LiEMass = typ58_12.Emin
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If

        ' The base is a square of side a centred on the origin, extruded by the plate thickness t.
        LiObj(0).x = -typ58_12.a / 2
        LiObj(0).y = -typ58_12.a / 2
        LiObj(0).z = 0
        LiObj(1) = LiObj(0)
        LiObj(1).x += typ58_12.a
        LiObj(2) = LiObj(1)
        LiObj(2).y += typ58_12.a
        LiObj(3) = LiObj(0)
        LiObj(3).y += typ58_12.a
        LiObj(4) = LiObj(0)
        LiObj(4).z = typ58_12.t
        New3DSolid = PlaSurProj(4, LiObj, typ58_12.t)

        '********************unseres Li896 aus dem Profilrundstahl*******
        LiObj(0).x = 0
        LiObj(0).y = 0
        LiObj(0).z = typ58_12.t
        LiObj(1) = LiObj(0)
        LiObj(1).z = Math.Abs(LiEMass) - LiRohrDM / 2
        LiQ = PlaZyl(LiObj(0), LiObj(1), typ58_12.Dxs)
        ' Only the plate solid is returned; the cylinder is disposed once it has been united into
        ' the plate.
        New3DSolid.BooleanOperation(BooleanOperationType.BoolUnite, LiQ)
        LiQ.Dispose()
        Li_58_12 = New3DSolid
    End Function

    '******************dynamische kette**********
    '*****Li_58_3456 Halteschelle (Elektrohalteschelle) mit Gelenken und Gewindebolzen durchgehend:
    Function Li_58_3456(ByVal strLiArtikel As String) As Solid3d
        Dim LiObj(15) As Vector
        Dim New3DSolid As Solid3d = Nothing
        Dim typ58_3456 As TYPE58_3456
        Dim LiQ As Solid3d = Nothing

        typ58_3456 = DimDataDb.LiDB_GetType58_3456(strLiArtikel)

        If insertPartManual = True Then
            LiEMass = typ58_3456.Emin
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If

        ' This builds the same plate and cylinder as Li_58_12, using values from the other record
        ' type.
        LiObj(0).x = -typ58_3456.a / 2
        LiObj(0).y = -typ58_3456.a / 2
        LiObj(0).z = 0
        LiObj(1) = LiObj(0)
        LiObj(1).x += typ58_3456.a
        LiObj(2) = LiObj(1)
        LiObj(2).y += typ58_3456.a
        LiObj(3) = LiObj(0)
        LiObj(3).y += typ58_3456.a
        LiObj(4) = LiObj(0)
        LiObj(4).z = typ58_3456.t
        New3DSolid = PlaSurProj(4, LiObj, typ58_3456.t)

        'unseres Li896 aus dem Profilrundstahl:
        LiObj(0).x = 0
        LiObj(0).y = 0
        LiObj(0).z = typ58_3456.t
        LiObj(1) = LiObj(0)
        ' The cylinder height again depends on LiEMass and LiRohrDM, which must already hold their
        ' values here, either from the branch above or from the caller.
        LiObj(1).z = Math.Abs(LiEMass) - LiRohrDM / 2


        LiQ = PlaZyl(LiObj(0), LiObj(1), typ58_3456.Dxs)
        'S Körper vereinigen
        New3DSolid.BooleanOperation(BooleanOperationType.BoolUnite, LiQ)

        LiQ.Dispose()
        Li_58_3456 = New3DSolid
    End Function
End Module
