' Builds a clamp for an L-shaped support from a cylinder along Z and a lug. The lug outline is
' assembled from separate lines and an arc, extruded and united with the cylinder. The finished
' body is turned a quarter turn about Z. The shared typ77anz and typ77dis are set to 2 and F, and
' extended data is written without LiEMass.
Imports Autodesk.AutoCAD.DatabaseServices
Imports DRALAVIK.Velvavex4Plant3D.GlobalDbVar
Imports DRALAVIK.Velvavex4Plant3D.GlobalVars
Imports DRALAVIK.Velvavex4Plant3D.TransformObjFuncs
Imports DRALAVIK.Velvavex4Plant3D.xDataFuncs
Imports DRALAVIK.Velvavex4Plant3D.TypeDefs
Imports DRALAVIK.Velvavex4Plant3D.Draw2dFuncs
Imports DRALAVIK.Velvavex4Plant3D.Draw3Dobjects
Imports DRALAVIK.Velvavex4Plant3D.TypeStructs

Module LiType60
    '*****L-träger rohrklemme**********************
    Function Li60(ByVal strLiArtikel As String) As Solid3d
        '***************************************
        Dim LiObj(15) As Vector
        Dim Platte As Solid3d = Nothing
        Dim Platte_2 As Solid3d = Nothing
        Dim pntL() As Entity
        Dim typ60 As TYPE60

        typ60 = DimDataDb.LiDB_GetType60(strLiArtikel)

        If insertPartManual = True Then
            LiEMass = typ60.e
        End If

        ' The cylinder of size d runs along Z from -x to -x + c.
        LiObj(0).x = 0
        LiObj(0).y = 0
        LiObj(0).z = -typ60.x
        LiObj(1) = LiObj(0)
        LiObj(1).z = -typ60.x + typ60.c

        'Rohr erstellen
        Platte = PlaZyl(LiObj(0), LiObj(1), typ60.d)

        'Lasche erstellen (L-Profil):
        LiObj(0).x = -typ60.F / 2
        LiObj(0).y = typ60.g / 2
        LiObj(0).z = LiEMass
        LiObj(1) = LiObj(0)
        LiObj(1).z = -typ60.x + typ60.c

        ' The outline is an Entity array grown one slot at a time. It holds a line down from z =
        ' LiEMass to the cylinder top, a line across by g, a line back up, and then the closing
        ' arc.
        ReDim pntL(0)
        pntL(UBound(pntL)) = CreateLine(LiObj(0), LiObj(1), "X")
        LiObj(0) = LiObj(1)

        LiObj(1).y -= typ60.g

        ReDim Preserve pntL(0 To UBound(pntL) + 1)
        pntL(UBound(pntL)) = CreateLine(LiObj(0), LiObj(1), "X")
        LiObj(0) = LiObj(1)
        LiObj(1).z = LiEMass

        ReDim Preserve pntL(0 To UBound(pntL) + 1)
        pntL(UBound(pntL)) = CreateLine(LiObj(0), LiObj(1), "X")
        LiObj(1).y = 0


        ReDim Preserve pntL(0 To UBound(pntL) + 1)
        ' The arc centre sits at y = 0, z = LiEMass, midway between the two upright lines, and its
        ' radius g/2 reaches both of their upper ends.
        pntL(UBound(pntL)) = CreateArc(LiObj(1), typ60.g / 2, 0, Math.PI, "X")
        LiObj(0).x = 0
        LiObj(0).y = 0
        LiObj(0).z = 0
        LiObj(1) = LiObj(0)
        ' Only the X span is used: the outline is extruded by F, the difference between these two
        ' points.
        LiObj(1).x = typ60.F

        Platte_2 = PlaSurProjFromFaceDef(pntL, LiObj(1).x - LiObj(0).x, "XZ")

        Platte.BooleanOperation(BooleanOperationType.BoolUnite, Platte_2)
        Platte_2.Dispose()

        RotateObjectAboutZ(Platte, Math.PI / 2)
        typ77anz = 2
        typ77dis = typ60.F

        xDataFuncs.AddXdataToLISEGApart(Platte, strLiArtikel, -99999, -99999, -99999)
        Li60 = Platte
    End Function
End Module
