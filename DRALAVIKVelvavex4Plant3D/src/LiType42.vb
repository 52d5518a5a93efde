' Builds Solid3d models of rail and plate parts for pipe clamps from dimension records looked up
' by article string. Li42 picks a builder from characters of the article and then attaches XData
' to the result; Li__IP is a separate entry point outside that dispatch. Each builder reads
' GlobalVars.LiRohrDM as the diameter of the round opening. When GlobalVars.insertPartManual is
' set, the builder overwrites LiDreh90 and LiRohrDM itself; otherwise the caller must have set
' LiRohrDM beforehand. The larger parts are closed outlines of lines and arcs that are extruded
' and united with cylinders.
Imports System.Math

Imports Autodesk.AutoCAD.DatabaseServices

Imports DRALAVIK.Velvavex4Plant3D.TypeStructs
Module LiType42
#Region "Li__IP-Isolierzwischenplatte"
    '
    '------Li__IP Isolierzwischenplatte-------------------------
    Public Function Li__IP(ByVal strLiArtikel As String) As Solid3d
        Dim eTa(2) As Vector
        '
        Dim litypIP As TYPE__IP = GlobalDbVar.DimDataDb.LiDB_GetType__IP(strLiArtikel)
        '
        If GlobalVars.insertPartManual Then
            GlobalVars.LiDreh90 = 0 ' Drehung auf 0 realer Wert ist unbekannt deshalb wird ein Wert fuer die Darstellung eingesetzt
            ' In manual insertion the diameter comes from the clamp-number lookup and replaces the
            ' global value, which stays set for any later builder that reads it.
            GlobalVars.LiRohrDM = GlobalDbVar.DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If
        '
        eTa(0).x = -litypIP.b / 2 : eTa(0).y = 0 : eTa(0).z = 0
        ' Mirroring eTa(0) gives a segment of length b centred on the origin along X. For example,
        ' b = 20 runs from x = -10 to x = 10, and PlaZyl spans that segment with LiRohrDM as its
        ' size.
        eTa(1).x = -eTa(0).x : eTa(1).y = eTa(0).y : eTa(1).z = eTa(0).z
        '
        Li__IP = Draw3Dobjects.PlaZyl(eTa(0), eTa(1), GlobalVars.LiRohrDM)
        '
    End Function
#End Region

#Region "Verzweigungsfunktion Li42"
    Public Function Li42(ByVal strLiArtikel As String) As Solid3d
        '
        If Mid(strLiArtikel, 3, 2) = "00" Then
            Li42 = Li_42_00(strLiArtikel)
        ElseIf Mid(strLiArtikel, 5, 2) = "17" Then
            Li42 = Li_42_17(strLiArtikel)
        ElseIf Mid(strLiArtikel, 3, 2) = "00" Then
            Li42 = Li_42_00(strLiArtikel)
        Else
            Li42 = Li_42standard(strLiArtikel)
        End If
        ' XData is attached only on this path; calling a Li_42_xx builder directly returns an
        ' untagged solid.
        xDataFuncs.AddXdataToLISEGApart(Li42, strLiArtikel, -99999, -99999, -99999)
    End Function
#End Region

#Region "Li42_00 Langlochschiene-Flansch Freistehend-Schiene offen-nach oben"
    Public Function Li_42_00(ByVal strLiArtikel As String) As Solid3d
        Dim eTa(2) As Vector
        '
        Dim litype4200 As TYPE4200 = GlobalDbVar.DimDataDb.LiDB_GetType4200(strLiArtikel)
        '
        If GlobalVars.insertPartManual Then
            GlobalVars.LiDreh90 = 0 ' Drehung auf 0 realer Wert ist unbekannt deshalb wird ein Wert fuer die Darstellung eingesetzt
            ' Unlike the other builders, manual insertion here sets the fixed diameter 323.9
            ' instead of looking it up by clamp number.
            GlobalVars.LiRohrDM = 323.9
        End If
        '
        eTa(0).x = -litype4200.b / 2 : eTa(0).y = 0 : eTa(0).z = 0
        ' This is the same centred X segment as in Li__IP, using b from the TYPE4200 record.
        eTa(1).x = -eTa(0).x : eTa(1).y = eTa(0).y : eTa(1).z = eTa(0).z
        '
        Li_42_00 = Draw3Dobjects.PlaZyl(eTa(0), eTa(1), GlobalVars.LiRohrDM)
        '
    End Function
#End Region

#Region "Li42_17 Langlochschiene-Gewindebohrungen"
    Public Function Li_42_17(ByVal strLiArtikel As String) As Solid3d
        Dim eta() As Vector = New Vector(15) {}
        Dim eLiFace() As Entity
        Dim tigma, a3, r, h As Double
        Dim tPartNew As Solid3d = Nothing, tPartTmp As Solid3d = Nothing
        '
        Dim litype42_17 As TYPE42_17 = GlobalDbVar.DimDataDb.LiDB_GetType42_17(strLiArtikel)
        '
        If GlobalVars.insertPartManual Then
            GlobalVars.LiDreh90 = 0 ' Drehung auf 0 realer Wert ist unbekannt deshalb wird ein Wert fuer die Darstellung eingesetzt
            GlobalVars.LiRohrDM = GlobalDbVar.DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If
        '
        litype42_17.F = litype42_17.F + 10 ''''--10 Korrektur da SUR von Velvavex immer 10 kleiner-(da unten in Zeichnung das Flanschprofil ausgerichtet wird=-5)
        ' The angle from a3 and r widens the top of the rail by h. For example, with LiRohrDM =
        ' 100, s = 5, a = 10, g = 10 and F = 40 after the +10, a3 = 35 and r = 50. Atan2(50, 35) ≈
        ' 0.96 rad, so h = 5 × 0.819 ≈ 4.1.
        a3 = litype42_17.F - 0.5 * litype42_17.g
        r = 0.5 * GlobalVars.LiRohrDM + litype42_17.s - 0.5 * litype42_17.a
        tigma = Atan2(r, a3)
        h = litype42_17.s * Sin(tigma)
        '
        'Schiene
        ReDim eLiFace(11)
        ' The twelve lines form one closed outline in the YZ plane at x = -a/2. Each line starts
        ' where the previous one ended, and the last line returns to this start at y =
        ' -(0.5·LiRohrDM + 2s), z = -e + B - s - F - 1.5g. Changing one coordinate means adjusting
        ' its neighbours, or the outline no longer closes.
        eta(0).x = -litype42_17.a / 2
        eta(0).y = -(0.5 * GlobalVars.LiRohrDM + 2 * litype42_17.s)
        eta(0).z = -litype42_17.e + litype42_17.B - litype42_17.s - litype42_17.F - litype42_17.g - 0.5 * litype42_17.g
        eta(1).x = eta(0).x : eta(1).y = eta(0).y : eta(1).z = eta(0).z + 2 * litype42_17.g + h
        eLiFace(0) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        ' The top edge runs from y = -(0.5a + h) to 0.5a + h, so the h from the angle above widens
        ' only the top.
        eta(0) = eta(1) : eta(1).y = -0.5 * litype42_17.a - h : eta(1).z = -litype42_17.e + litype42_17.B
        eLiFace(1) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        eta(0) = eta(1) : eta(1).y = 0.5 * litype42_17.a + h
        eLiFace(2) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        eta(0) = eta(1) : eta(1).y = 0.5 * GlobalVars.LiRohrDM + 2 * litype42_17.s
        eta(1).z = -litype42_17.e + litype42_17.B - litype42_17.s - litype42_17.F + 0.5 * litype42_17.g + h
        eLiFace(3) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        eta(0) = eta(1) : eta(1).z = eta(1).z - 2 * litype42_17.g - h
        eLiFace(4) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        eta(0) = eta(1) : eta(1).y = eta(1).y - litype42_17.s
        eLiFace(5) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        eta(0) = eta(1) : eta(1).z = eta(1).z + 2 * litype42_17.g
        eLiFace(6) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        eta(0) = eta(1) : eta(1).y = 0.5 * litype42_17.a : eta(1).z = -litype42_17.e + litype42_17.B - litype42_17.s
        eLiFace(7) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        eta(0) = eta(1) : eta(1).y = -0.5 * litype42_17.a
        eLiFace(8) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        eta(0) = eta(1) : eta(1).y = -0.5 * GlobalVars.LiRohrDM - litype42_17.s
        eta(1).z = -litype42_17.e + litype42_17.B - litype42_17.s - litype42_17.F + 0.5 * litype42_17.g
        eLiFace(9) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        eta(0) = eta(1) : eta(1).z = eta(1).z - 2 * litype42_17.g
        eLiFace(10) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        eta(0) = eta(1) : eta(1).y = eta(1).y - litype42_17.s
        eLiFace(11) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        ' The closed outline is extruded by the rail width a to give the rail body that the next
        ' pieces are united into.
        tPartNew = Draw3Dobjects.PlaSurProjFromFaceDef(eLiFace, litype42_17.a, "YZ") '2. Bauteil
        '
        'Schale um den Rohrradius
        ReDim eLiFace(7)
        ' The shell outline uses two walls of thickness s at y = ±0.5·LiRohrDM, joined by inner
        ' and outer half arcs about (x, 0, -e). Its wall top at -e + B - s - F + 0.5g matches the
        ' rail outline, so the two solids meet there.
        eta(0).x = -0.5 * litype42_17.a
        eta(0).y = -0.5 * GlobalVars.LiRohrDM - litype42_17.s
        eta(0).z = -litype42_17.e
        eta(1) = eta(0) : eta(1).z = -litype42_17.e + litype42_17.B - litype42_17.s - litype42_17.F + 0.5 * litype42_17.g
        eLiFace(0) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        eta(0) = eta(1) : eta(1).y = eta(1).y + litype42_17.s
        eLiFace(1) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        eta(0) = eta(1) : eta(1).z = -litype42_17.e
        eLiFace(2) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        eta(3).x = eta(0).x : eta(3).y = 0 : eta(3).z = -litype42_17.e
        ' This arc spans PI to 2·PI with radius 0.5·LiRohrDM, connecting the inner wall ends at y
        ' = -0.5·LiRohrDM and y = +0.5·LiRohrDM.
        eLiFace(3) = Draw2dFuncs.CreateArc(eta(3), 0.5 * GlobalVars.LiRohrDM, PI, 2 * PI, "X")
        ' eta(2) keeps the top of the left inner wall so the right inner wall can be built at the
        ' same height by switching y only.
        eta(2) = eta(0)
        eta(0) = eta(1) : eta(0).y = 0.5 * GlobalVars.LiRohrDM
        eta(1) = eta(2) : eta(1).y = eta(0).y
        eLiFace(4) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        eta(0) = eta(1) : eta(1).y = eta(1).y + litype42_17.s
        eLiFace(5) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        eta(0) = eta(1) : eta(1).z = -litype42_17.e
        eLiFace(6) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        'Bogen erstellen
        eLiFace(7) = Draw2dFuncs.CreateArc(eta(3), 0.5 * GlobalVars.LiRohrDM + litype42_17.s, PI, 2 * PI, "X")
        ' tigma no longer holds the angle here; it is reused as the extrusion length a.
        tigma = litype42_17.a
        tPartTmp = Draw3Dobjects.PlaSurProjFromFaceDef(eLiFace, tigma, "YZ") '2. Bauteil
        tPartNew.BooleanOperation(BooleanOperationType.BoolUnite, tPartTmp)
        ' After each union the merged-in temporary solid is disposed, and only tPartNew is
        ' returned.
        tPartTmp.Dispose()
        '
        'Zylinder oben und unten
        eta(0).x = 0 : eta(0).y = -0.5 * GlobalVars.LiRohrDM - 2 * litype42_17.s - 1.5 * litype42_17.g
        ' This z is the midpoint of the side lugs, which span 2g from -e + B - s - F - 1.5g
        ' upward. The cylinder of size g runs through both lugs along Y and reaches 1.5g beyond
        ' each outer face.
        eta(0).z = -litype42_17.e + litype42_17.B - litype42_17.s - litype42_17.F - 0.5 * litype42_17.g
        eta(1).x = eta(0).x : eta(1).y = 0.5 * GlobalVars.LiRohrDM + 2 * litype42_17.s + 1.5 * litype42_17.g : eta(1).z = eta(0).z
        tPartTmp = Draw3Dobjects.PlaZyl(eta(0), eta(1), litype42_17.g)
        tPartNew.BooleanOperation(BooleanOperationType.BoolUnite, tPartTmp)
        tPartTmp.Dispose()
        '
        Li_42_17 = tPartNew

    End Function
#End Region

#Region "Li42_standard-Rohrleitungsschiene-Freistehend-geschlossen"
    Public Function Li_42standard(ByVal strLiArtikel As String) As Solid3d
        Dim eta(15) As Vector
        Dim phi(2) As Double, beta(2) As Double
        Dim eLiFace(7) As Entity
        Dim tigma, gamma As Double
        Dim tPartNew As Solid3d = Nothing, tPartTmp As Solid3d = Nothing, tPartCopy As Solid3d = Nothing
        '
        Dim litype42 As TYPE42 = GlobalDbVar.DimDataDb.LiDB_GetType42(strLiArtikel)
        '
        If GlobalVars.insertPartManual Then
            GlobalVars.LiDreh90 = 0 ' Drehung auf 0 realer Wert ist unbekannt deshalb wird ein Wert fuer die Darstellung eingesetzt
            GlobalVars.LiRohrDM = GlobalDbVar.DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If
        '
        'Raumwinkel zur Definition der Kontur der Grundplatte errechnen
        phi(0) = Asin(litype42.F / GlobalVars.LiRohrDM)
        tigma = GlobalVars.LiRohrDM / 2 * Cos(phi(0))
        beta(0) = PI - 2 * phi(0)

        phi(1) = Asin((litype42.F + 2 * litype42.s) / (GlobalVars.LiRohrDM + 2 * litype42.s))
        ' This is the same construction for the outer face, with radius LiRohrDM/2 + s and the
        ' line y = -(F/2 + s).
        gamma = (GlobalVars.LiRohrDM / 2 + litype42.s) * Cos(phi(1))
        beta(1) = PI - 2 * phi(1)
        '
        eta(10).x = -litype42.B / 2 : eta(10).y = 0 : eta(10).z = -litype42.e : eta(11) = eta(10) : eta(11).x = litype42.B / 2

        ' The outline starts at the top z = c at y = -F/2 - s and steps inward by s. The inner arc
        ' then spans only the angles between the two intersection points found above.
        eta(0).x = eta(10).x : eta(0).y = -litype42.F / 2 - litype42.s : eta(0).z = litype42.c : eta(1) = eta(0) : eta(1).y = eta(1).y + litype42.s
        eLiFace(0) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        '
        eta(0) = eta(1) : eta(1).z = eta(10).z + tigma
        eLiFace(1) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        '
        eLiFace(2) = Draw2dFuncs.CreateArc(eta(10), 0.5 * GlobalVars.LiRohrDM, PI / 2 + phi(0), 1.5 * PI - phi(0), "X")
        '
        eta(0).z = -litype42.e - tigma
        ' The bottom edge at -2e - c mirrors the top edge c about the pipe centre z = -e, so the
        ' half outline is symmetric top to bottom.
        eta(1) = eta(0) : eta(1).z = eta(10).z - litype42.e - litype42.c
        eLiFace(3) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        '
        eta(0) = eta(1) : eta(1).y = eta(1).y - litype42.s
        eLiFace(4) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        '
        eta(0) = eta(1) : eta(1).z = eta(10).z - gamma
        eLiFace(5) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        '
        eLiFace(6) = Draw2dFuncs.CreateArc(eta(10), 0.5 * GlobalVars.LiRohrDM + litype42.s, PI / 2 + phi(1), 1.5 * PI - phi(1), "X")
        '
        eta(0) = eta(1) : eta(0).z = eta(10).z + gamma : eta(1).z = litype42.c
        eLiFace(7) = Draw2dFuncs.CreateLine(eta(0), eta(1), "X")
        '
        'Teil 1 - Kopie von Li42
        '1. Flansch
        tigma = litype42.B
        tPartNew = Draw3Dobjects.PlaSurProjFromFaceDef(eLiFace, tigma, "YZ")
        ' The clone is taken before any union, so it holds only the one-sided half.
        tPartCopy = tPartNew.Clone
        '
        TransformObjFuncs.RotateObjectAboutZ(tPartCopy, PI) 'um 180 Grad drehen
        tPartNew.BooleanOperation(BooleanOperationType.BoolUnite, tPartCopy) 'Kopiertes TeilObject einfügen
        tPartCopy.Dispose()
        '
        'Teil 2 Zylinder oben
        eta(0).x = 0 : eta(0).y = -2 * litype42.F : eta(0).z = 0
        ' Both cylinders run along Y over length 4F, centred on y = 0. They sit at z = 0 and z =
        ' -2e, which places them symmetrically about the pipe centre z = -e.
        eta(1) = eta(0) : eta(1).y = eta(0).y + 4 * litype42.F
        tPartCopy = Draw3Dobjects.PlaZyl(eta(0), eta(1), litype42.D2)
        tPartNew.BooleanOperation(BooleanOperationType.BoolUnite, tPartCopy)
        tPartCopy.Dispose()
        '
        'Zylinder unten
        eta(0).x = 0 : eta(0).y = -2 * litype42.F : eta(0).z = -2 * litype42.e
        eta(1) = eta(0) : eta(1).y = eta(0).y + 4 * litype42.F
        tPartCopy = Draw3Dobjects.PlaZyl(eta(0), eta(1), litype42.D2)
        tPartNew.BooleanOperation(BooleanOperationType.BoolUnite, tPartCopy)
        tPartCopy.Dispose()
        '
        Li_42standard = tPartNew
        '
    End Function
#End Region

End Module
