' Builds two solids from catalog rows. Li_3L extrudes one notched profile and returns it without
' xdata. Li36 first rescales the TYPE36 dimensions to the globals LiRohrDM and LiEMass. It then
' unites two side bars, a cross cylinder, a twelve-point plate whose lower edge follows the
' LiRohrDM circle centred at (0, 0, -LiEMass), two side cylinders and a PlaEckbo body into one
' solid tagged with LiEMass.
Option Strict Off
Module LiType36
    Public Function Li_3L(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim P(8) As Vector
        Dim typeData As TYPE3L = DimDataDb.LiDB_GetType3L(strLiArtikel)

        If insertPartManual = True Then
            LiDreh90 = 0
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If


        ' Achsenpunkt, Winkeldefinition
        P(0).x = typeData.B1 / 2 + 1.5 * typeData.N
        P(0).y = typeData.N / 2
        P(0).z = 0

        P(1).x = P(0).x
        P(1).y = P(0).y
        P(1).z = P(0).z + 2 * typeData.N

        P(2).x = P(1).x - 1.5 * typeData.N
        P(2).y = P(1).y
        P(2).z = P(1).z

        P(3).x = P(2).x
        P(3).y = P(2).y
        P(3).z = typeData.N

        P(4).x = -P(3).x
        P(4).y = P(3).y
        P(4).z = P(3).z

        P(5).x = -P(2).x
        P(5).y = P(2).y
        P(5).z = P(2).z

        P(6).x = -P(1).x
        P(6).y = P(1).y
        P(6).z = P(1).z

        P(7).x = -P(1).x
        P(7).y = P(1).y
        P(7).z = P(0).z

        Li_3L = Draw3Dobjects.PlaSurProj(8, P, -typeData.N)
    End Function
    Public Function Li36(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim P(15) As Vector
        Dim i As Integer
        Dim SolidHelp1 As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim SolidHelp2 As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim r As Double
        Dim DeltaH As Double
        Dim DeltaR As Double
        Dim Alpha As Double
        Dim Beta As Double
        Dim rm As Double

        Dim typeData As TYPE36 = DimDataDb.LiDB_GetType36(strLiArtikel)

        If insertPartManual = True Then
            LiEMass = typeData.e
            LiRohrDM = typeData.DA
        End If

        ' DeltaR is how far the LiRohrDM radius falls short of DA/2, and DeltaH is how far LiEMass
        ' falls short of e. With DA 100, LiRohrDM 90, e 300 and LiEMass 280, these are 5 and 20.
        ' As a result, h drops by 15, a by 10 and H8 by 20, while HS grows by 5.
        DeltaR = (typeData.DA - LiRohrDM) / 2
        DeltaH = typeData.e - LiEMass

        ' 1: Maße anpassen
        typeData.h = typeData.h - DeltaH + DeltaR
        ' g has to use the already corrected h. It is the height above the circle centre at which
        ' the plate outline meets the circle.
        typeData.g = LiEMass + typeData.L12 - typeData.h
        typeData.a = typeData.a - 2 * DeltaR
        typeData.H8 = typeData.H8 - DeltaH
        typeData.HS = typeData.HS + DeltaR

        For i = 0 To 1
            ' Achsenpunkt, Winkeldefinition
            'Unter-bzw-Oberkante der Tragekonstruktion
            P(0).x = -typeData.s / 2
            P(0).y = -(typeData.B5 / 2) * Posneg(i)
            P(0).z = typeData.L12

            P(1) = P(0)
            P(1).x = P(0).x + typeData.s
            P(2) = P(1)
            ' es entsteht ein Problem beim "L"-Zirkulationsbügel..HADM,
            ' wenn der Stabdurchmesser "B5" bzw. "B7" größer wird. 
            ' Fazit: Der Kehlschweissnaht-Eckpunkt von "B7" stösst nicht fehlerfrei an 
            ' den Kehlschweissnaht-Eckpunkt von "B5", wenn "B5" bzw. "B7" größer wird.
            P(2).y = -(typeData.B7 / 2 + 2) * Posneg(i)
            P(3) = P(2)
            P(3).x = P(0).x
            P(4) = P(0)
            P(4).z = P(0).z - typeData.h + typeData.HS + typeData.H8

            ' The first pass creates the solid and the second unites into it, so every later union
            ' has a target.
            If SolidHelp1 Is Nothing Then
                SolidHelp1 = Draw3Dobjects.PlaSurProj(4, P, P(4).z - P(0).z)
            Else
                SolidHelp2 = Draw3Dobjects.PlaSurProj(4, P, P(4).z - P(0).z)
                SolidHelp1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, SolidHelp2)
                SolidHelp2.Dispose()
            End If
        Next

        ' Achsenpunkt, Winkeldefinition 
        P(0).x = 0
        P(0).y = -(typeData.B5 + typeData.B7) / 2
        P(0).z = 0
        P(1) = P(0)
        P(1).y = P(0).y + typeData.B5 + typeData.B7
        SolidHelp2 = Draw3Dobjects.PlaZyl(P(0), P(1), typeData.D1)
        SolidHelp1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, SolidHelp2)
        SolidHelp2.Dispose()

        ' Achsenpunkt, Winkeldefinition
        P(0).x = -typeData.s / 2
        P(0).y = -typeData.B5 / 2
        P(0).z = typeData.L12 - typeData.h + typeData.HS + typeData.H8
        P(1).x = P(0).x
        P(1).y = (-typeData.a / 2)
        P(1).z = P(0).z - typeData.H8
        P(2) = P(1)
        P(2).z = P(2).z - typeData.HS

        P(14).x = 0
        P(14).y = 0
        P(14).z = -LiEMass

        ' g must stay within ±LiRohrDM/2, or Acos returns NaN. Alpha is the half-angle of the arc
        ' the plate covers, so P(3) and P(8) lie on the circle at height g above its centre.
        Alpha = Math.Acos((typeData.g / (LiRohrDM / 2)))
        Beta = Alpha / 4
        ' The points at radius rm = R/cos(Beta) sit at odd multiples of Beta, which makes each of
        ' the five segments from P(3) to P(8) tangent to the circle. The edge therefore encloses
        ' the arc without cutting into it. With R 50 and g 25, Alpha is 60°, Beta is 15° and rm is
        ' about 51.76.
        rm = (LiRohrDM / 2) / Math.Cos(Beta)
        r = Math.PI / 2 + Alpha

        P(3).x = P(0).x
        P(3).y = P(14).y + (LiRohrDM / 2) * Math.Cos(r)
        P(3).z = P(14).z + (LiRohrDM / 2) * Math.Sin(r)

        P(4).x = P(0).x
        P(4).y = P(14).y + rm * Math.Cos(r - Beta)
        P(4).z = P(14).z + rm * Math.Sin(r - Beta)

        P(5).x = P(0).x
        P(5).y = P(14).y + rm * Math.Cos(r - 3 * Beta)
        P(5).z = P(14).z + rm * Math.Sin(r - 3 * Beta)

        P(6).x = P(0).x
        P(6).y = P(14).y + rm * Math.Cos(r - 5 * Beta)
        P(6).z = P(14).z + rm * Math.Sin(r - 5 * Beta)

        P(7).x = P(0).x
        P(7).y = P(14).y + rm * Math.Cos(r - 7 * Beta)
        P(7).z = P(14).z + rm * Math.Sin(r - 7 * Beta)

        P(8).x = P(0).x
        P(8).y = P(14).y + (LiRohrDM / 2) * Math.Cos(Math.PI / 2 - Alpha)
        P(8).z = P(14).z + (LiRohrDM / 2) * Math.Sin(Math.PI / 2 - Alpha)


        ' P(9) to P(11) mirror P(2), P(1) and P(0) across y = 0 to close the outline. P(12) only
        ' supplies the thickness s.
        P(9) = P(2)
        P(9).y = P(2).y + typeData.a

        P(10) = P(1)
        P(10).y = P(1).y + typeData.a

        P(11) = P(0)
        P(11).y = P(0).y + typeData.B5

        P(12) = P(0)
        P(12).x = P(0).x + typeData.s

        SolidHelp2 = Draw3Dobjects.PlaSurProj(12, P, P(12).x - P(0).x)

        SolidHelp1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, SolidHelp2)
        SolidHelp2.Dispose()

        ' Bohrungen der Mulde
        For i = 0 To 1
            P(0).x = 0
            ' Each cylinder centre sits LiRohrDM/2 + d/2 from the axis, so a cylinder of diameter
            ' d touches the circle's side. It runs from the contact height g down to the circle
            ' centre.
            P(0).y = -(LiRohrDM + typeData.d) / 2 * Posneg(i)
            P(0).z = -LiEMass + typeData.g

            P(1) = P(0)
            P(1).z = P(0).z - (typeData.g)

            SolidHelp2 = Draw3Dobjects.PlaZyl(P(0), P(1), typeData.d)
            SolidHelp1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, SolidHelp2)
            SolidHelp2.Dispose()
        Next

        P(0).x = -0.6 * typeData.s
        P(0).y = -LiRohrDM / 2
        P(0).z = -LiEMass

        P(1) = P(0)
        P(1).y = P(1).y - typeData.d
        P(2) = P(1)
        P(2).x = P(2).x + 1.2 * typeData.s
        P(3) = P(2)
        P(3).y = P(0).y

        P(4).x = 0
        P(4).y = 0
        P(4).z = -LiEMass

        ' A rectangle 1.2·s wide and d deep, set just outside the circle at its centre height, is
        ' passed to PlaEckbo together with the circle centre, LiDreh90 and π.
        SolidHelp2 = Draw3Dobjects.PlaEckbo(P, P(4), LiDreh90, Math.PI)

        SolidHelp1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, SolidHelp2)
        SolidHelp2.Dispose()

        'xData einlesen
        xDataFuncs.AddXdataToLISEGApart(SolidHelp1, strLiArtikel, LiEMass, -99999, -99999)


        Li36 = SolidHelp1
    End Function
End Module
