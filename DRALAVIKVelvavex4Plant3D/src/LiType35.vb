''' <summary>
''' Builds a slotted block for the TYPE35 article. An eight-point outline is extruded along X. Two
''' leg cylinders and a central cross cylinder along Y are then united into it, and xdata is
''' attached with all three dimension slots set to -99999.
''' </summary>
Module LiType35
    Public Function Li35(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim P(10) As Vector
        Dim Std As Integer
        Dim SolidHelp As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim SolidHelp2 As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing

        Dim typeData As TYPE35 = DimDataDb.LiDB_GetType35(strLiArtikel)

        If insertPartManual = True Then
            LiEMass = typeData.e
        End If

        ' Achsenpunkt, Winkeldefinition
        P(0).x = -typeData.l / 2
        P(0).y = -typeData.B / 2
        P(0).z = 0

        P(1) = P(0)
        P(1).z = P(1).z + LiEMass
        P(2) = P(1)
        P(2).y = P(2).y + typeData.B
        P(3) = P(2)
        P(3).z = P(0).z
        P(4) = P(3)
        ' The slot is i + 4 wide and rises to LiEMass - PL, leaving a top web PL thick. For
        ' example, B 100 and i 16 give legs 40 wide on either side of a 20-wide slot.
        P(4).y = (typeData.i + 4) / 2

        P(5) = P(4)
        P(5).z = P(5).z + LiEMass - typeData.PL

        P(6) = P(5)
        P(6).y = P(5).y - typeData.i - 4
        P(7) = P(6)
        P(7).z = P(0).z

        P(8) = P(0)
        P(8).x = P(8).x + typeData.l

        SolidHelp = Draw3Dobjects.PlaSurProj(8, P, typeData.l)

        ' Die Zylindrischen Ausschnitte
        For Std = 0 To 1
            P(0).x = 0
            P(0).y = Posneg(Std) * typeData.B / 2
            P(0).z = 0

            P(1) = P(0)
            ' The end point is B/2 minus the leg width (B - (i + 4))/2, both scaled by
            ' Posneg(Std), so each cylinder spans exactly one leg. Its diameter l equals the
            ' extrusion length.
            P(1).y = P(1).y - Posneg(Std) * (typeData.B - (typeData.i + 4)) / 2

            SolidHelp2 = Draw3Dobjects.PlaZyl(P(0), P(1), typeData.l)

            SolidHelp.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, SolidHelp2)
            SolidHelp2.Dispose()
        Next

        ' Die zentrale Mittelbohrung
        P(0).x = 0
        P(0).y = -typeData.Q / 2
        P(0).z = 0
        P(1) = P(0)
        P(1).y = P(1).y + typeData.Q
        SolidHelp2 = Draw3Dobjects.PlaZyl(P(0), P(1), typeData.F)

        SolidHelp.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, SolidHelp2)
        SolidHelp2.Dispose()

        'xData einlesen
        xDataFuncs.AddXdataToLISEGApart(SolidHelp, strLiArtikel, -99999, -99999, -99999)

        Li35 = SolidHelp
    End Function


End Module
