Imports Autodesk.AutoCAD.DatabaseServices

Imports System.Math


Imports DRALAVIK.Velvavex4Plant3D.TypeStructs

Module LiType41
    '
    '------Li41-Stuetzschelle-------------------------
    Public Function Li41(ByVal strLiArtikel As String) As Solid3d
        '
        If Mid(strLiArtikel, 6, 1) < "3" Then
            ' The sixth character of the article number picks the builder: below "3" gives Li41_1,
            ' and anything else gives Li41_3. A number shorter than six characters makes Mid
            ' return an empty string, which sorts below "3" and so selects Li41_1.
            Li41 = Li41_1(strLiArtikel)
        Else
            Li41 = Li41_3(strLiArtikel)
        End If
        '
        xDataFuncs.AddXdataToLISEGApart(Li41, strLiArtikel, -99999, -99999, -99999)
    End Function
    '
    '------Li41_1-------------------------
    Public Function Li41_1(ByVal strLiArtikel As String) As Solid3d
        Dim eTa(15) As Vector
        Dim eLiFace(5) As Entity
        Dim eSchnittp(2) As Double
        ' Five lines fill eLiFace(0) to (4) and the closing arc takes eLiFace(5).
        Dim iteFa As Integer, iteFaMax As Integer = 6 'Flaechendefinition
        '
        Dim lityp41_1 As TYPE41_1 = GlobalDbVar.DimDataDb.LiDB_GetType41_1(strLiArtikel)
        '
        eTa(2).x = -lityp41_1.a / 2 : eTa(2).y = -lityp41_1.t / 2 : eTa(2).z = -lityp41_1.h
        eTa(3) = eTa(2)
        eTa(3).x = eTa(3).x + lityp41_1.a
        eTa(1) = eTa(2)
        ' Points 2 and 3 are the lower corners at x = ±a/2, z = -h, and points 1 and 4 sit g above
        ' them. Example: a 100, h 50 and g 20 give corners at x ±50, z -50, with the raised points
        ' at z -30.
        eTa(1).z = eTa(1).z + lityp41_1.g
        eTa(4) = eTa(3)
        eTa(4).z = eTa(4).z + lityp41_1.g
        '
        eTa(10).x = 0
        eTa(10).y = eTa(2).y
        eTa(10).z = lityp41_1.c - lityp41_1.r
        '
        Call calc_schnittpunkte(eTa(1).x, eTa(1).z, eTa(10).x, eTa(10).z, lityp41_1.r, eTa(8).x, eTa(9).x, eTa(8).z, eTa(9).z)
        '
        If eTa(8).x < eTa(9).x Then
            ' calc_schnittpunkte writes two candidate points into eTa(8) and eTa(9). Here the
            ' smaller x becomes eTa(0), and the next call keeps the larger x as eTa(5). Both take
            ' the profile's y.
            eTa(0) = eTa(8) : eTa(0).y = eTa(1).y
        Else
            eTa(0) = eTa(9) : eTa(0).y = eTa(1).y
        End If
        '
        Call calc_schnittpunkte(eTa(4).x, eTa(4).z, eTa(10).x, eTa(10).z, lityp41_1.r, eTa(8).x, eTa(9).x, eTa(8).z, eTa(9).z)
        '
        If eTa(8).x > eTa(9).x Then
            eTa(5) = eTa(8) : eTa(5).y = eTa(1).y
        Else
            eTa(5) = eTa(9) : eTa(5).y = eTa(1).y
        End If
        '
        'Polylinienzug erstellen
        For iteFa = 0 To iteFaMax - 2
            eLiFace(iteFa) = Draw2dFuncs.CreateLine(eTa(iteFa), eTa(iteFa + 1), "Y")
        Next iteFa
        '
        'Bogen erstellen
        Dim alpha1 As Double = Asin((eTa(5).z - eTa(10).z) / lityp41_1.r)
        ' The lines run 0-1-2-3-4-5, and this arc of radius r about eTa(10) (x 0, z c - r) closes
        ' from eTa(5) back to eTa(0). Its angles come from eTa(5)'s height over the centre.
        eLiFace(5) = Draw2dFuncs.CreateArc(eTa(10), lityp41_1.r, alpha1, PI - alpha1, "Y")
        '
        Li41_1 = Draw3Dobjects.PlaSurProjFromFaceDef(eLiFace, lityp41_1.t, "XZ")
        '
    End Function
    '
    '------Li41_3-------------------------
    Public Function Li41_3(ByVal strLiArtikel As String) As Solid3d
        Dim eTa(15) As Vector
        Dim eLiFace(4) As Entity
        Dim eSchnittp(2) As Double
        Dim entArc As Autodesk.AutoCAD.DatabaseServices.Arc
        Dim eta1 As Double, eta2 As Double
        Dim iteFaMax As Integer = 6 'Anzahl der Flaechen
        Dim sPartTmp As Solid3d = Nothing
        '
        Dim li41_3struct As TYPE41_3 = GlobalDbVar.DimDataDb.LiDB_GetType41_3(strLiArtikel)
        '
        li41_3struct.a1 = li41_3struct.a1 * PI / 180
        ' a1 and a2 are converted from degrees to radians in the local copy, e.g. 30° becomes
        ' about 0.524.
        li41_3struct.a2 = li41_3struct.a2 * PI / 180
        '
        'Polylinienzug definieren
        eTa(1).x = li41_3struct.RA * Cos(PI - li41_3struct.a1)
        eTa(1).y = -li41_3struct.t / 2
        eTa(1).z = li41_3struct.RA * Sin(PI - li41_3struct.a1)
        eTa(6) = eTa(1)
        '
        eTa(2).x = li41_3struct.RA * Cos(PI - li41_3struct.a2)
        eTa(2).y = eTa(1).y
        eTa(2).z = li41_3struct.RA * Sin(PI - li41_3struct.a2)
        '
        eTa(5).x = (li41_3struct.RA + 10) * Cos(PI - li41_3struct.a1)
        eTa(5).y = eTa(2).y
        ' eTa(1) and eTa(2) lie on radius RA about the origin at angles PI - a1 and PI - a2, and
        ' eTa(5) lies 10 further out on eTa(1)'s ray. Example: RA 100 and a1 30° give eTa(1) at x
        ' -86.6, z 50 and eTa(5) at x -95.3, z 55.
        eTa(5).z = (li41_3struct.RA + 10) * Sin(PI - li41_3struct.a1)
        '
        eTa(10).x = -li41_3struct.r
        eTa(10).y = eTa(2).y
        eTa(10).z = li41_3struct.r + li41_3struct.e + li41_3struct.g
        '
        Call calc_schnittpunkte(eTa(5).x, eTa(5).z, eTa(10).x, eTa(10).z, li41_3struct.R1, eTa(8).x, eTa(9).x, eTa(8).z, eTa(9).z)
        If eTa(8).x < eTa(9).x Then
            ' As in Li41_1, eTa(4) keeps the smaller-x candidate and eTa(3) below keeps the
            ' larger.
            eTa(4) = eTa(8) : eTa(4).y = eTa(1).y
        Else
            eTa(4) = eTa(9) : eTa(4).y = eTa(1).y
        End If
        '
        Call calc_schnittpunkte(eTa(2).x, eTa(2).z, eTa(10).x, eTa(10).z, li41_3struct.R1, eTa(8).x, eTa(9).x, eTa(8).z, eTa(9).z)
        If eTa(8).x > eTa(9).x Then
            eTa(3) = eTa(8) : eTa(3).y = eTa(1).y
        Else
            eTa(3) = eTa(9) : eTa(3).y = eTa(1).y
        End If
        '
        'entArc wird durch eTa(3) und eTa(4) und Winkel alpha aufgespannt
        Dim alpha1 As Double = Asin((eTa(3).z - eTa(10).z) / li41_3struct.R1)
        entArc = Draw2dFuncs.CreateArc(eTa(10), li41_3struct.R1, alpha1, PI - 2 * alpha1, "-Y")
        eLiFace(0) = entArc
        ' The line ends are reset to the arc's actual start and end points, so the lines meet the
        ' arc exactly and the profile closes.
        eTa(3).x = entArc.StartPoint.X : eTa(3).y = entArc.StartPoint.Y : eTa(3).z = entArc.StartPoint.Z
        eTa(4).x = entArc.EndPoint.X : eTa(4).y = entArc.EndPoint.Y : eTa(4).z = entArc.EndPoint.Z
        '
        eta1 = PI - li41_3struct.a1
        eta2 = -li41_3struct.a2 + li41_3struct.a1
        '
        eTa(0).x = 0
        eTa(0).y = eTa(1).y
        eTa(0).z = 0
        entArc = Draw2dFuncs.CreateArc(eTa(0), li41_3struct.RA, PI - li41_3struct.a2, PI - li41_3struct.a1, "-Y")
        eLiFace(3) = entArc
        ' The same applies to the RA arc between eTa(2) and eTa(1).
        eTa(2).x = entArc.StartPoint.X : eTa(2).y = entArc.StartPoint.Y : eTa(2).z = entArc.StartPoint.Z
        eTa(1).x = entArc.EndPoint.X : eTa(1).y = entArc.EndPoint.Y : eTa(1).z = entArc.EndPoint.Z
        '
        'Polylinienzug erstellen
        eLiFace(1) = Draw2dFuncs.CreateLine(eTa(4), eTa(5), "X")
        eLiFace(2) = Draw2dFuncs.CreateLine(eTa(5), eTa(1), "X")
        ' Together with both arcs, these lines close the profile: 3, arc to 4, 5, 1, arc to 2,
        ' back to 3.
        eLiFace(4) = Draw2dFuncs.CreateLine(eTa(2), eTa(3), "X")
        '
        sPartTmp = Draw3Dobjects.PlaSurProjFromFaceDef(eLiFace, li41_3struct.t, "YZ")
        '
        MoveObject(sPartTmp, -eTa(10).x, 0, -eTa(10).z)
        '
        Li41_3 = sPartTmp
    End Function
End Module
