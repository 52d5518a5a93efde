''' <summary>
''' Builds one solid for the TYPE33 article from three unions: a rod down the Z axis from the
''' origin, a flat trapezoidal lug at its lower end, and a cross cylinder along Y at the lug's base.
''' Each helper solid is disposed after it is united. The result is tagged with xdata that carries
''' LiEMass before it is returned.
''' </summary>
Module LiType33
    Public Function Li33(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim P(4) As Vector
        Dim TemplAssy33 As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim SolidHelp As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim typeData As TYPE33 = DimDataDb.LiDB_GetType33(strLiArtikel)

        If insertPartManual = True Then
            LiEMass = LiBreiteEing
        End If

        ' Achsenpunkt, Winkeldefinition
        P(0).x = 0
        P(0).y = 0
        P(0).z = 0

        P(1) = P(0)
        ' The rod stops F above the lug base. With LiEMass 200 and F 50 it ends at z = -150, which
        ' is exactly where the trapezoid's top edge lies.
        P(1).z = -LiEMass + typeData.F

        TemplAssy33 = Draw3Dobjects.PlaZyl(P(0), P(1), typeData.d)

        P(0).x = -typeData.r
        P(0).y = -typeData.SG / 2
        P(0).z = -LiEMass
        P(1).x = (-typeData.c / 2)
        P(1).y = P(0).y
        P(1).z = P(0).z + typeData.F
        P(2) = P(1)
        P(2).x = P(2).x + typeData.c
        P(3) = P(0)
        P(3).x = P(3).x + 2 * typeData.r
        P(4) = P(0)
        P(4).y = P(4).y + typeData.SG

        SolidHelp = Draw3Dobjects.PlaSurProj(4, P, typeData.SG)
        TemplAssy33.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, SolidHelp)
        SolidHelp.Dispose()

        P(0).x = 0
        P(0).y = -typeData.SG / 2
        P(0).z = -LiEMass
        P(1) = P(0)
        P(1).y = P(1).y + typeData.SG
        ' This cylinder lies on the lug's bottom edge at z = -LiEMass, spans its thickness SG and
        ' gets 2·r, the lug's bottom width.
        SolidHelp = Draw3Dobjects.PlaZyl(P(0), P(1), typeData.r * 2)
        TemplAssy33.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, SolidHelp)
        SolidHelp.Dispose()

        'xData einlesen
        xDataFuncs.AddXdataToLISEGApart(TemplAssy33, strLiArtikel, LiEMass, -99999, -99999)
        Li33 = TemplAssy33
    End Function

End Module
