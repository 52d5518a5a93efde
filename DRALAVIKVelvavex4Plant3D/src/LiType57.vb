' Builds a flat-steel pipe holder as a single extruded profile, choosing one of two shapes from
' the article string. The result is tagged with extended data carrying LiEMass. In manual
' insertion both builders read the pipe diameter first, because the dimension lookup takes
' LiRohrDM as an argument, and only then take LiEMass from the record's e. Profile heights run up
' to |LiEMass| minus the pipe's depth at that point.
Imports Autodesk.AutoCAD.DatabaseServices
Imports DRALAVIK.Velvavex4Plant3D.GlobalDbVar
Imports DRALAVIK.Velvavex4Plant3D.GlobalVars
Imports DRALAVIK.Velvavex4Plant3D.TransformObjFuncs
Imports DRALAVIK.Velvavex4Plant3D.xDataFuncs
Imports DRALAVIK.Velvavex4Plant3D.TypeDefs
Imports DRALAVIK.Velvavex4Plant3D.Draw2dFuncs
Imports DRALAVIK.Velvavex4Plant3D.Draw3Dobjects
Imports DRALAVIK.Velvavex4Plant3D.TypeStructs

Module LiType57
    '*****Rohrhalter aus Flachstahl:
    Function Li57(ByVal strLiArtikel As String) As Solid3d
        ' ***************************************
        If Mid(strLiArtikel, 5, 2) = "11" Then
            Li57 = Li_57_11(strLiArtikel)
        Else
            Li57 = Li_57_12(strLiArtikel)
        End If
        xDataFuncs.AddXdataToLISEGApart(Li57, strLiArtikel, LiEMass, -99999, -99999)
    End Function

    '*****Rohrhalter aus Flachstahl:
    Function Li_57_11(ByVal strLiArtikel As String) As Solid3d
        Dim LiObj(15) As Vector
        Dim typ57_11 As TYPE57_11

        If insertPartManual = True Then
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If
        typ57_11 = DimDataDb.LiDB_GetType57_11(strLiArtikel, LiRohrDM)

        If insertPartManual = True Then
            LiEMass = typ57_11.e
        End If

        ' This is an eight-point T outline: a base plate B wide and t thick, with a web t thick up
        ' to |LiEMass| - LiRohrDM/2. Point 8 only sets the extrusion length a along X.
        LiObj(0).x = -typ57_11.a / 2
        LiObj(0).y = -typ57_11.B / 2
        LiObj(0).z = 0

        LiObj(1) = LiObj(0)
        LiObj(1).y += typ57_11.B
        LiObj(2) = LiObj(1)
        LiObj(2).z = typ57_11.t
        LiObj(3) = LiObj(2)
        LiObj(3).y = typ57_11.t / 2
        LiObj(4) = LiObj(3)
        LiObj(4).z = Math.Abs(LiEMass) - LiRohrDM / 2
        LiObj(5) = LiObj(4)
        LiObj(5).y -= typ57_11.t
        LiObj(6) = LiObj(5)
        LiObj(6).z = typ57_11.t
        LiObj(7) = LiObj(0)
        LiObj(7).z = typ57_11.t
        LiObj(8) = LiObj(0)
        LiObj(8).x += typ57_11.a

        Li_57_11 = PlaSurProj(8, LiObj, LiObj(8).x - LiObj(0).x)
    End Function

    '*****Li_57_12 rohrhalter aus flachstahl***************
    Function Li_57_12(ByVal strLiArtikel As String) As Solid3d
        Dim LiObj(15) As Vector
        Dim LiBg As Double
        Dim LiDelta As Double
        Dim Z_pos As Double
        Dim typ57_12 As TYPE57_12


        If insertPartManual = True Then
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If
        typ57_12 = DimDataDb.LiDB_GetType57_12(strLiArtikel, LiRohrDM)

        If insertPartManual = True Then
            LiEMass = typ57_12.e
        End If

        ' LiBg is the angle at which a point B/2 off centre lies on the pipe circle, so B must not
        ' exceed LiRohrDM. Z_pos is that point's depth below the pipe axis, and LiDelta bevels the
        ' leg top across its thickness t. For example, LiRohrDM = 200, B = 100 and t = 10 give
        ' LiBg = π/6, Z_pos ≈ 86.6 and LiDelta ≈ 2.89.
        LiBg = Math.Asin(typ57_12.B / LiRohrDM)
        LiDelta = (typ57_12.t / 2) * Math.Tan(LiBg)
        Z_pos = (LiRohrDM / 2) * Math.Cos(LiBg)

        ' The outline is a U with two legs, each t thick, ending at |LiEMass| - Z_pos ± LiDelta.
        ' The outer face is higher, so each leg top slopes with the pipe surface.
        LiObj(0).x = -typ57_12.a / 2
        LiObj(0).y = -typ57_12.B / 2
        LiObj(0).z = 0
        LiObj(1) = LiObj(0)
        LiObj(1).z = Math.Abs(LiEMass) - Z_pos + LiDelta
        LiObj(2) = LiObj(1)
        LiObj(2).y += typ57_12.t
        LiObj(2).z = Math.Abs(LiEMass) - Z_pos - LiDelta
        LiObj(3) = LiObj(2)
        LiObj(3).z = typ57_12.t
        LiObj(4) = LiObj(3)
        LiObj(4).y = typ57_12.B / 2 - typ57_12.t
        LiObj(5) = LiObj(2)
        LiObj(5).y = LiObj(4).y
        LiObj(6) = LiObj(1)
        LiObj(6).y = typ57_12.B / 2
        LiObj(7) = LiObj(6)
        LiObj(7).z = 0
        LiObj(8) = LiObj(0)
        LiObj(8).x += typ57_12.a
        Li_57_12 = PlaSurProj(8, LiObj, LiObj(8).x - LiObj(0).x)
    End Function
End Module
