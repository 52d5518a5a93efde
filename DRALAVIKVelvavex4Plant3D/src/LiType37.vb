''' <summary>
''' Builds one or two frames for the TYPE37 article. After the dimensions are matched to LiRohrDM,
''' the last article character decides between one frame and two frames side by side joined by a
''' two-step bridge. Each frame is a fourteen-point outline whose lower edge follows the circle
''' centred at (0, 0, -LiEMass) on tangent segments, plus two side plates and a PlaEckbo body.
''' Everything is united into one solid tagged with LiEMass.
''' </summary>
Module LiType37
    Public Function Li37(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d


        Dim Beta As Double
        Dim Wid As Double
        Dim Hoeh As Double
        Dim P(15) As Vector
        Dim iDx As Integer
        Dim Std As Integer
        Dim iSeite As Integer
        Dim Alpha As Double
        Dim Tiefe As Double
        Dim SolidHelp As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim SolidHelp2 As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim r As Double
        Dim HelpRstattB As Double


        Dim typeData As TYPE37 = DimDataDb.LiDB_GetType37(strLiArtikel)

        If insertPartManual = True Then
            LiEMass = typeData.e - typeData.EB
            LiDreh90 = 0
            LiRohrDM = typeData.DA
        End If

        ' Hoeh uses c before it is adjusted, so it keeps the catalog value. a and c then shrink by
        ' the full diameter gap; for example, DA 100 and LiRohrDM 90 take 10 off each.
        Hoeh = typeData.c - typeData.DA
        HelpRstattB = typeData.DA - LiRohrDM
        Tiefe = typeData.e - LiEMass
        typeData.a = typeData.a - HelpRstattB
        typeData.c = typeData.c - HelpRstattB

        ' The last character is compared as text. Digits 0 to 6, anything sorting before "6" and
        ' an empty article give one frame; 7 to 9 and letters give two.
        If Right(strLiArtikel, 1) <= "6" Then
            Std = 1
        Else
            Std = 2
        End If

        If Std = 2 Then
            ' The bridge spans both frames in X, with width b1 + v. It is a block m wide going
            ' down Hoeh, followed by a block Hoeh wide that continues down to depth w.
            P(0).x = -typeData.b1 / 2 - typeData.v / 2
            P(0).y = -typeData.m / 2
            P(0).z = 0
            P(1) = P(0)
            P(1).x = P(1).x + typeData.b1 + typeData.v
            P(2) = P(1)
            P(2).y = P(2).y + typeData.m
            P(3) = P(2)
            P(3).x = P(0).x
            P(4) = P(0)
            P(4).z = P(4).z - Hoeh
            SolidHelp = Draw3Dobjects.PlaSurProj(4, P, P(4).z - P(0).z)
            ' zweite Aufweitung

            P(0).x = -typeData.b1 / 2 - typeData.v / 2
            P(0).y = -Hoeh / 2
            P(0).z = -Hoeh

            P(1) = P(0)
            P(1).x = P(1).x + typeData.b1 + typeData.v
            P(2) = P(1)
            P(2).y = P(2).y + Hoeh
            P(3) = P(2)
            P(3).x = P(0).x
            P(4) = P(0)
            P(4).z = P(4).z - typeData.w + Hoeh

            SolidHelp2 = Draw3Dobjects.PlaSurProj(4, P, P(4).z - P(0).z)

            SolidHelp.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, SolidHelp2)
            SolidHelp2.Dispose()
        End If


        For iDx = 0 To Std - 1
            ' The offset term is zero when Std is 1, which centres the frame on x = 0. With two
            ' frames, each frame is moved by (v + b1)/2 scaled by Posneg(iDx).
            P(0).x = -typeData.b1 / 2 + Posneg(iDx) * (Std - 1) * (typeData.v + typeData.b1) / 2
            P(0).y = -typeData.m / 2
            P(0).z = 0
            P(1).x = P(0).x
            P(1).y = -typeData.a / 2
            P(1).z = -typeData.h
            P(2) = P(1)
            P(2).z = -typeData.B + typeData.k
            P(3) = P(2)
            P(3).y = P(3).y + typeData.P

            P(14).x = 0
            P(14).y = 0
            P(14).z = -LiEMass
            ' This uses the same tangent construction as the plate in Li36, but the arc ends at
            ' height LiEMass - B above the centre, so P(4) and P(9) fall at z = -B. That height
            ' must stay within ±LiRohrDM/2, or Acos returns NaN.
            Alpha = Math.Acos(((LiEMass - typeData.B) / (LiRohrDM / 2)))
            Beta = Alpha / 4
            Wid = (LiRohrDM / 2) / Math.Cos(Beta)
            r = Math.PI / 2 + Alpha


            P(4).x = P(0).x
            P(4).y = P(14).y + LiRohrDM / 2 * Math.Cos(r)
            P(4).z = P(14).z + LiRohrDM / 2 * Math.Sin(r)
            P(5).x = P(0).x
            P(5).y = P(14).y + Wid * Math.Cos(r - Beta)
            P(5).z = P(14).z + Wid * Math.Sin(r - Beta)
            P(6).x = P(0).x
            P(6).y = P(14).y + Wid * Math.Cos(r - 3 * Beta)
            P(6).z = P(14).z + Wid * Math.Sin(r - 3 * Beta)
            P(7).x = P(0).x
            P(7).y = P(14).y + Wid * Math.Cos(r - 5 * Beta)
            P(7).z = P(14).z + Wid * Math.Sin(r - 5 * Beta)
            P(8).x = P(0).x
            P(8).y = P(14).y + Wid * Math.Cos(r - 7 * Beta)
            P(8).z = P(14).z + Wid * Math.Sin(r - 7 * Beta)
            P(9).x = P(0).x
            P(9).y = P(14).y + LiRohrDM / 2 * Math.Cos(Math.PI / 2 - Alpha)
            P(9).z = P(14).z + LiRohrDM / 2 * Math.Sin(Math.PI / 2 - Alpha)

            P(10) = P(3)
            P(10).y = P(3).y + typeData.a - 2 * typeData.P
            P(11) = P(2)
            P(11).y = P(2).y + typeData.a
            P(12) = P(1)
            P(12).y = P(1).y + typeData.a
            P(13) = P(0)
            P(13).y = P(0).y + typeData.m
            ' P(14) held the circle centre for the arc. It is overwritten only after P(4) to P(9)
            ' are computed, and now supplies the thickness b1.
            P(14) = P(0)
            P(14).x = P(0).x + typeData.b1

            ' With two frames the bridge already exists, so every frame is united into it. With
            ' one frame, the first outline becomes the solid.
            If SolidHelp Is Nothing Then
                SolidHelp = Draw3Dobjects.PlaSurProj(14, P, P(14).x - P(0).x)
            Else
                SolidHelp2 = Draw3Dobjects.PlaSurProj(14, P, P(14).x - P(0).x)
                SolidHelp.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, SolidHelp2)
                SolidHelp2.Dispose()
            End If


            For iSeite = 0 To 1
                P(0).x = -typeData.B4 / 2 + Posneg(iDx) * (Std - 1) * (typeData.v / 2 + typeData.b1 / 2)
                ' Each side plate starts on the circle at y = -Posneg(iSeite)·LiRohrDM/2 and
                ' extends Hoeh outward, from z = -B + k down to the centre height -LiEMass.
                P(0).y = -LiRohrDM / 2 * Posneg(iSeite)
                P(0).z = -typeData.B + typeData.k

                P(1) = P(0)
                P(1).y = P(0).y - Hoeh * Posneg(iSeite)
                P(2) = P(1)
                P(2).x = P(2).x + typeData.B4
                P(3) = P(2)
                P(3).y = P(0).y
                P(4) = P(0)
                P(4).z = -LiEMass

                SolidHelp2 = Draw3Dobjects.PlaSurProj(4, P, P(4).z - P(0).z)

                SolidHelp.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, SolidHelp2)
                SolidHelp2.Dispose()
            Next

            'Clip2
            P(0).x = -typeData.B4 / 2 + Posneg(iDx) * (Std - 1) * (typeData.v / 2 + typeData.b1 / 2)
            P(0).y = -LiRohrDM / 2 * Posneg(iSeite)
            P(0).z = -LiEMass
            P(1) = P(0)
            P(1).y = P(0).y - Hoeh
            P(2) = P(1)
            P(2).x = P(2).x + typeData.B4
            P(3) = P(2)
            P(3).y = P(0).y


            P(4).x = 0
            P(4).y = 0
            P(4).z = -LiEMass

            ' A rectangle B4 wide and Hoeh deep at centre height is passed to PlaEckbo together
            ' with the circle centre, LiDreh90 and π.
            SolidHelp2 = Draw3Dobjects.PlaEckbo(P, P(4), LiDreh90, Math.PI)

            SolidHelp.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, SolidHelp2)
            SolidHelp2.Dispose()

        Next

        'xData einlesen
        xDataFuncs.AddXdataToLISEGApart(SolidHelp, strLiArtikel, LiEMass, -99999, -99999)

        Li37 = SolidHelp
    End Function


End Module
