''' <summary>
''' Builds a symmetric bracket for the TYPE34 article. One half is assembled first: a plate with two
''' united cylinders, a tapered angle with a subtracted hole and, when d4 &gt; 0, an extra cylinder.
''' That half is then cloned and turned 180° about Z to form the other half. Widths A and C are
''' first reduced by the gap between the globals LiBreiteOrig and LiBreiteEing, so the part follows
''' the entered width, which is also written to the xdata.
''' </summary>
Module LiType34
    Public Function Li34(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim P(15) As Vector
        Dim TemplAssy As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim TemplAssyMir As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim iZylCount As Integer = -1
        Dim SolidHelp1 As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim SolidHelp3 As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim SolidHelp2 As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim SolidHelp4 As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing


        Dim typeData As TYPE34 = DimDataDb.LiDB_GetType34(strLiArtikel, LiBreiteEing)

        If insertPartManual = True Then
            LiBreiteOrig = typeData.L
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If


        ' Both widths lose the same amount. With LiBreiteOrig 300 and LiBreiteEing 280, A and C
        ' each drop by 20.
        typeData.A = typeData.A - (LiBreiteOrig - LiBreiteEing)
        typeData.C = typeData.C - (LiBreiteOrig - LiBreiteEing)

        '*** Ankerplatte 
        ' Achsenpunkt, Winkeldefinition
        P(0).x = typeData.N1 / 2
        ' Y starts at (A - LiBreiteEing)/2 because the finished plate is later shifted by
        ' LiBreiteEing/2, which puts its outer edge at A/2, flush with the angle's outer edge.
        P(0).y = (typeData.A - LiBreiteEing) / 2
        P(0).z = -typeData.Er + typeData.B / 2 - typeData.D / 2 - typeData.t1 / 2

        P(1) = P(0)
        P(1).y = P(0).y - typeData.F
        P(2) = P(1)
        P(2).x = -P(1).x
        P(3) = P(2)
        P(3).y = P(0).y

        SolidHelp1 = Draw3Dobjects.PlaSurProj(4, P, typeData.t1)

        ' Space für Bohrung
        P(0).x = typeData.H / 2
        P(0).y = 0
        P(0).z = -typeData.Er + typeData.B / 2 - typeData.D / 2
        P(1) = P(0)
        P(1).x = P(0).x - typeData.K
        SolidHelp3 = Draw3Dobjects.PlaZyl(P(0), P(1), typeData.d2)
        ' A clone is united so SolidHelp3 itself can be rotated by 180° for the opposite bore.
        SolidHelp1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, SolidHelp3.Clone)
        TransformObjFuncs.RotateObjectAboutZ(SolidHelp3, Math.PI)
        SolidHelp1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, SolidHelp3)
        SolidHelp3.Dispose()
        ' The shift comes after both cylinders are united, so they move with the plate from y = 0
        ' to y = LiBreiteEing/2.
        TransformObjFuncs.MoveObject(SolidHelp1, 0, LiBreiteEing / 2, 0)

        TemplAssy = SolidHelp1
        SolidHelp1 = Nothing

        '*** Befestigungswinkel
        P(0).x = -typeData.N1 / 2 - typeData.s
        P(0).y = typeData.A / 2
        P(0).z = -typeData.Er + typeData.B / 2

        ' The six-point outline lies in the plane x = -N1/2 - s. It is full width A for the first
        ' D of depth, then tapers straight to width d1 at depth B.
        P(1) = P(0)
        P(1).y = -P(1).y
        P(2) = P(1)
        P(2).z = P(1).z - typeData.D
        P(3) = P(2)
        P(3).y = -typeData.d1 / 2
        P(3).z = P(1).z - typeData.B
        P(4) = P(3)
        P(4).y = -P(3).y
        P(5) = P(0)
        P(5).z = P(2).z

        SolidHelp2 = Draw3Dobjects.PlaSurProj(6, P, typeData.s)

        ' Space 22 für Bohrungen Scherbeanspruchung
        P(0).x = -typeData.N1 / 2 - typeData.s
        P(0).y = 0
        ' The hole centre at z = -Er lies halfway down the angle, whose top is -Er + B/2 and whose
        ' bottom is -Er - B/2.
        P(0).z = -typeData.Er
        P(1) = P(0)
        P(1).x = -typeData.N1 / 2
        SolidHelp4 = Draw3Dobjects.PlaZyl(P(0), P(1), typeData.d1)
        SolidHelp2.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolSubtract, SolidHelp4)
        SolidHelp4.Dispose()

        ' Den Blechwinkel an die Ankerplatte
        TemplAssy.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, SolidHelp2)
        SolidHelp2.Dispose()

        If typeData.d4 > 0 Then
            ' Aussparung falls vorhanden
            Dim A As Double = 1 - ((typeData.C - typeData.d1) / (typeData.A - typeData.d1))
            Dim B As Double = typeData.D + (typeData.B - typeData.D) * A
            P(0).x = -typeData.H / 2
            P(0).y = -typeData.C / 2
            P(0).z = -typeData.Er + typeData.B / 2 - B / 2
            P(1) = P(0)
            P(1).x = P(1).x + typeData.H
            SolidHelp4 = Draw3Dobjects.PlaZyl(P(0), P(1), typeData.d4)
            TemplAssy.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, SolidHelp4)
            SolidHelp4.Dispose()
        End If


        ' Spiegeln
        TemplAssyMir = TemplAssy.Clone
        TransformObjFuncs.RotateObjectAboutZ(TemplAssy, Math.PI)
        TemplAssyMir.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, TemplAssy)
        TemplAssy.Dispose()


        'xData einlesen
        xDataFuncs.AddXdataToLISEGApart(TemplAssyMir, strLiArtikel, -99999, LiBreiteEing, -99999)


        Li34 = TemplAssyMir

    End Function

End Module
