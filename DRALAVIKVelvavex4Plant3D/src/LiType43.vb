''' <summary>
''' Builds the 3D solid for a type 43 clamp from the dimension record looked up by article string,
''' around a pipe circle of diameter LiRohrDM centred at y = 0, z = -e. A closed line-and-arc
''' profile for one side of the clamp is extruded by B, then united with a copy turned 180° about Z
''' to give both halves. Three cylinders along Y are then united into it: one of diameter D1 at z =
''' 0, and two of diameter D2 at z = -e ± a. Article Xdata is attached before the solid is returned.
''' When insertPartManual is set, the shared globals LiRohrDM and LiDreh90 are overwritten first, so
''' the geometry uses the database pipe diameter.
''' </summary>
Module LiType43

    Function Li43(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim ecken(15) As TypeDefs.Vector, polygon() As Autodesk.AutoCAD.DatabaseServices.Entity, testmass() As Double
        Dim LiMitte As TypeDefs.Vector
        Dim myLI As TypeStructs.TYPE43
        Dim hKarton As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim hQuader As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing

        Dim alpha, beta, epsilon As Double
        Dim gamma, delta, gammad1 As Double

        ReDim testmass(2)

        myLI = GlobalDbVar.DimDataDb.LiDB_GetType43(strLiArtikel)

        ' soll die Li-Größe über die Dimension durchprogrammiert werden?
        '-----------------------------------
        If (insertPartManual = True) Then
            LiDreh90 = 0
            LiRohrDM = GlobalDbVar.DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If

        LiMitte.x = 0.0
        LiMitte.y = 0.0
        LiMitte.z = -myLI.e

        ' alpha is the half-angle at which a chord of width F cuts the pipe circle, and gamma is
        ' that chord's height from the centre; e.g. LiRohrDM = 100, F = 20 gives alpha ≈ 0.201 rad
        ' and gamma ≈ 48.99. An F larger than LiRohrDM makes Asin return NaN.
        alpha = System.Math.Asin(myLI.F / LiRohrDM)
        gamma = LiRohrDM / 2 * System.Math.Cos(alpha)
        beta = System.Math.PI - 2 * alpha

        ' Same construction for the outer circle of radius LiRohrDM/2 + s cut by a chord of width
        ' F + 2s, giving delta as the height of the outer arc's ends.
        epsilon = System.Math.Asin((myLI.F + 2 * myLI.s) / (LiRohrDM + 2 * myLI.s))
        delta = (LiRohrDM / 2 + myLI.s) * System.Math.Cos(epsilon)
        gammad1 = System.Math.PI - 2 * epsilon

        'Ausrichtung entlang RohrLinie
        ecken(10).x = -myLI.B / 2
        ecken(10).y = 0.0
        ecken(10).z = -myLI.e
        ecken(11) = ecken(10)
        ecken(11).x = myLI.B / 2

        ReDim polygon(7)

        ecken(0).x = ecken(10).x
        ecken(0).y = -myLI.F / 2 - myLI.s
        ecken(0).z = myLI.c

        ecken(1) = ecken(0)
        ecken(1).y += myLI.s
        polygon(0) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")


        ecken(0) = ecken(1)
        ecken(1).z = ecken(10).z + gamma
        polygon(1) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ' Arc angles run from +Y toward +Z, so the ends at PI/2 + alpha and 3PI/2 - alpha lie at y
        ' = -F/2, z = -e ± gamma, exactly where the line before ends and the line after starts.
        polygon(2) = Draw2dFuncs.CreateArc(ecken(10), 0.5 * LiRohrDM, System.Math.PI / 2 + alpha, 1.5 * System.Math.PI - alpha, "X")

        ecken(0).z = -myLI.e - gamma
        ecken(1) = ecken(0)
        ecken(1).z = ecken(10).z - myLI.a - myLI.C1
        polygon(3) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ecken(0) = ecken(1)
        ecken(1).y = ecken(1).y - myLI.s
        polygon(4) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ecken(0) = ecken(1)
        ecken(1).z = ecken(10).z - delta
        polygon(5) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")


        ' The outer arc ends at y = -(F/2 + s), z = -e ± delta, matching the segments on either
        ' side, so the loop closes back at the starting corner at z = c.
        polygon(6) = Draw2dFuncs.CreateArc(ecken(10), 0.5 * LiRohrDM + myLI.s, System.Math.PI / 2 + epsilon, 1.5 * System.Math.PI - epsilon, "X")


        ecken(0) = ecken(1)
        ecken(0).z = ecken(10).z + delta

        ecken(1).z = myLI.c
        polygon(7) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        hKarton = Draw3Dobjects.PlaSurProjFromFaceDef(polygon, myLI.B, "YZ")

        ' Turning the clone by PI about Z maps y to -y, which gives the opposite half; the clone
        ' is disposed after the union because only hKarton is returned.
        hQuader = DirectCast(hKarton.Clone(), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        TransformObjFuncs.RotateObjectAboutZ(hQuader, System.Math.PI)

        hKarton.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, hQuader)
        hQuader.Dispose()

        ecken(0).x = 0.0
        ecken(0).y = -2 * myLI.F
        ecken(0).z = 0

        ecken(1) = ecken(0)
        ecken(1).y = ecken(0).y + 4 * myLI.F

        hQuader = Draw3Dobjects.PlaZyl(ecken(0), ecken(1), myLI.D1)
        hKarton.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, hQuader)
        hQuader.Dispose()

        '-----------------------------------------------------------
        ecken(0).x = 0.0                    ' create zyl1
        ecken(0).y = -1.5 * myLI.F
        ecken(0).z = LiMitte.z + myLI.a

        ecken(1) = ecken(0)
        ecken(1).y = ecken(0).y + 3 * myLI.F

        hQuader = Draw3Dobjects.PlaZyl(ecken(0), ecken(1), myLI.D2)
        hKarton.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, hQuader)
        hQuader.Dispose()

        ecken(0).x = 0.0                       ' create zyl2
        ecken(0).y = -1.5 * myLI.F
        ecken(0).z = LiMitte.z - myLI.a

        ecken(1) = ecken(0)
        ecken(1).y = ecken(0).y + 3 * myLI.F

        hQuader = Draw3Dobjects.PlaZyl(ecken(0), ecken(1), myLI.D2)
        hKarton.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, hQuader)
        hQuader.Dispose()

        'Write Xdata to Solid3d
        '----------------------
        xDataFuncs.AddXdataToLISEGApart(hKarton, strLiArtikel, -99999, -99999, -99999)


        Li43 = hKarton
    End Function
End Module
