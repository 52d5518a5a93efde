' Builds AutoCAD 3D solids for the type 16 actuator from an article number, using dimension rows
' from GlobalDbVar.DimDataDb. Li16 picks a variant from characters of the article, builds it and
' attaches xdata with the current LiEMass. Li_16_15, which the "9" variant also uses, unites end
' plates, U-profile posts, type 11 rods and a drive plate. Li_16_25 builds a housing, a type 11
' shaft and terminal box parts between two transverse cylinders that lie LiEMass apart. Both
' builders overwrite the shared LiEMass just before each Li11 call and restore the saved value
' after it, so later positions and the xdata use the original length.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module LiType16
    '#############################################################################################
    '''Type 16
    '''Steller  - Artikel-Nr. 96.x.xx

    Public Function Uprofile(ByVal h As Double, ByVal B As Double, ByVal t1 As Double, ByVal t2 As Double, ByVal l As Double) As Solid3d
        ' The channel outline lies in the x-y plane: an h-wide web from y = 0 to -t2 and two
        ' flanges of thickness t1 reaching to y = -B, open toward -y. With h = 100, B = 50, t1 = 5
        ' and t2 = 8 the flange inner faces are at x = ±45.
        Dim mPosVektor(9) As TypeDefs.Vector

        '###############
        '''# Definition Rahmen
        mPosVektor(0).x = -h / 2
        mPosVektor(0).y = 0
        mPosVektor(0).z = 0
        mPosVektor(1) = mPosVektor(0)
        mPosVektor(1).x = mPosVektor(1).x + h
        mPosVektor(2) = mPosVektor(1)
        mPosVektor(2).y = -B
        mPosVektor(3) = mPosVektor(2)
        mPosVektor(3).x = mPosVektor(3).x - t1
        mPosVektor(4) = mPosVektor(3)
        mPosVektor(4).y = -t2
        mPosVektor(5) = mPosVektor(4)
        mPosVektor(5).x = mPosVektor(0).x + t1
        mPosVektor(6) = mPosVektor(5)
        mPosVektor(6).y = mPosVektor(3).y
        mPosVektor(7) = mPosVektor(6)
        mPosVektor(7).x = mPosVektor(0).x
        mPosVektor(8) = mPosVektor(0)
        mPosVektor(8).z = l
        ' Point 8 lies l above point 0, so the eight-point outline is extruded along z from 0 to
        ' l.
        Uprofile = PlaSurProj(8, mPosVektor, mPosVektor(8).z - mPosVektor(0).z)
    End Function

    ''' <summary>
    ''' The checks run in order, so an article ending in "9" goes to Li_16_9 even when character 5
    ''' is "2" or "6".
    ''' </summary>
    Public Function Li16(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim mPosVektor(9) As TypeDefs.Vector

        'Schalterversion
        If Microsoft.VisualBasic.Right(strLiArtikel, 1) = "9" Then
            Li16 = Li_16_9(strLiArtikel)
            'Kupplungsversion
        ElseIf Mid(strLiArtikel, 5, 1) = "2" Or Mid(strLiArtikel, 5, 1) = "6" Then
            ' Character 5 picks this branch, for example "962326".
            Li16 = Li_16_25(strLiArtikel)
        Else
            Li16 = Li_16_15(strLiArtikel)
        End If
        ' The builders restore LiEMass before they return, so the xdata gets the length that was
        ' current when Li16 was called.
        Call AddXdataToLISEGApart(Li16, strLiArtikel, LiEMass, -99999, -99999)
    End Function

    Public Function Li_16_15(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim mPosVektor(9) As TypeDefs.Vector
        Dim mSoliZ As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim mSoli2 As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing : Dim mSoli3 As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing : Dim mL2 As Double : Dim mStutzenabstand As Double
        Dim mi As Integer : Dim mj As Integer : Dim mNummer As Integer : Dim mLi As TypeStructs.TYPE16_15
        Dim mStutzenNr As Double

        mLi = GlobalDbVar.DimDataDb.LiDB_GetType16_15(strLiArtikel)
        ' mL2 keeps the incoming LiEMass because the post loop overwrites it around each Li11
        ' call.
        mL2 = LiEMass
        '################################
        '''#Definition Portale
        'An- und Abtriebsbock
        For mj = 0 To 1
            mPosVektor(0).x = -mLi.b1 / 2
            mPosVektor(0).y = -mLi.F / 2
            mPosVektor(0).z = 0
            mPosVektor(1) = mPosVektor(0)
            mPosVektor(1).x = mPosVektor(1).x + mLi.b1
            mPosVektor(2) = mPosVektor(1)
            mPosVektor(2).y = mPosVektor(2).y + mLi.F
            mPosVektor(3) = mPosVektor(2)
            mPosVektor(3).x = mPosVektor(0).x
            mPosVektor(4) = mPosVektor(0)
            mPosVektor(4).z = mPosVektor(0).z + mLi.t
            For mi = 0 To 1
                mPosVektor(5).x = 0
                ' Each plate centre sits a1/2 - F/2 from y = 0, so the outer edge of a plate F
                ' wide lies a1/2 out; with a1 = 400 and F = 60 the centre is 170 out.
                mPosVektor(5).y = posneg(mj) * (mLi.a1 / 2 - mLi.F / 2)
                mPosVektor(5).z = mi * (mLi.k - mLi.t)
                mSoliZ = PlaSurProj(4, mPosVektor, mPosVektor(4).z - mPosVektor(0).z)
                RotateObjectAboutZ(mSoliZ, mj * Math.PI)
                MoveObject(mSoliZ, mPosVektor(5).x, mPosVektor(5).y, mPosVektor(5).z)
                If mSoli2 Is Nothing Then
                    mSoli2 = mSoliZ
                Else
                    mSoli2.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, mSoliZ)
                    mSoliZ.Dispose()
                End If
            Next
        Next
        ' Posts are centred on x = 0 with spacing N, because mNummer = 1 - count. With count = 3
        ' and N = 200, mNummer = -2 and the posts sit at -200, 0 and 200; a single post sits at 0.
        For mStutzenNr = 1 To mLi.count 'Anzahl der Stutzen
            mNummer = CInt((mLi.count / 2 - 0.5) * (-2))
            mStutzenabstand = mLi.N / 2 * (mNummer + 2 * (mStutzenNr - 1))
            For mj = 0 To 1
                mPosVektor(5).x = mStutzenabstand
                mPosVektor(5).y = posneg(mj) * (mLi.a1 / 2 - 10)
                mPosVektor(5).z = mLi.t
                ' The channel starts at z = t and is k - 2t long, so it fills the gap between the
                ' bottom plate's top face and the top plate's lower face at k - t.
                mSoliZ = Uprofile(mLi.b1 / mLi.count - 20, mLi.F - 20, mLi.t, mLi.t, mLi.k - 2 * mLi.t)
                RotateObjectAboutZ(mSoliZ, (1 - mj) * Math.PI)
                MoveObject(mSoliZ, mPosVektor(5).x, mPosVektor(5).y, mPosVektor(5).z)
                mSoli2.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, mSoliZ)
                mSoliZ.Dispose()
            Next
            Dim strLI11Artikel As String = "11" + Mid(strLiArtikel, 3, 2) + "15"
            Dim mLI11 As TypeStructs.TYPE11 = GlobalDbVar.DimDataDb.LiDB_GetType11(strLI11Artikel)
            LiEMass = mLI11.e + (mLi.e - mL2)
            mPosVektor(5).x = mStutzenabstand
            mPosVektor(5).y = 0
            ' The rod solid is placed at k + h - x above the base.
            mPosVektor(5).z = mLi.k + mLI11.h - mLI11.x
            mSoliZ = Li11(strLI11Artikel)
            MoveObject(mSoliZ, mPosVektor(5).x, mPosVektor(5).y, mPosVektor(5).z)
            mSoli2.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, mSoliZ)
            mSoliZ.Dispose() : LiEMass = mL2
            mPosVektor(0).x = mStutzenabstand : mPosVektor(0).y = 0
            mPosVektor(0).z = mLi.k + mLI11.h
            mPosVektor(1).x = mStutzenabstand : mPosVektor(1).y = 0
            ' The connecting cylinder runs from k + h to LiEMass - s, using the restored length.
            mPosVektor(1).z = LiEMass - mLi.s
            mSoliZ = PlaZyl(mPosVektor(0), mPosVektor(1), mLI11.DL1)
            mSoli2.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, mSoliZ)
            mSoliZ.Dispose()
        Next
        '''# Definition Rahmen Antrieb
        If mLi.count <= 1 Then
            'wenn Antrieb unverschiebbar
            mPosVektor(0).x = 0
            mPosVektor(0).y = 0
            ' With one post or none, the drive part is a cylinder of size l from z = LiEMass down
            ' by s.
            mPosVektor(0).z = LiEMass
            mPosVektor(1) = mPosVektor(0)
            mPosVektor(1).z = mPosVektor(0).z - mLi.s
            mSoliZ = PlaZyl(mPosVektor(0), mPosVektor(1), mLi.l)
            mSoli2.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, mSoliZ)
            mSoliZ.Dispose()
        Else
            ' With several posts, a C by l rectangle centred at z = LiEMass is built by flipping
            ' signs corner by corner and extruded by -s.
            mPosVektor(0).x = mLi.C / 2
            mPosVektor(0).y = mLi.l / 2
            mPosVektor(0).z = LiEMass
            mPosVektor(1) = mPosVektor(0) : mPosVektor(1).x = -mPosVektor(1).x
            mPosVektor(2) = mPosVektor(1) : mPosVektor(2).y = -mPosVektor(2).y
            mPosVektor(3) = mPosVektor(2) : mPosVektor(3).x = -mPosVektor(3).x
            mSoliZ = PlaSurProj(4, mPosVektor, -mLi.s)
            mSoli2.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, mSoliZ)
            mSoliZ.Dispose()
        End If

        '++ Fuss-Rahmen 
        If 1 < mLi.count Then
            ' The foot bars exist only with more than one post. Each outline is aa1 by t1 at
            ' height k + H - O - P + 10 + bb1 and is extruded by -bb1, after which each side is
            ' rotated and moved A/2 out in y.
            For mi = 0 To 1
                mPosVektor(0).x = mLi.aa1 / 2
                mPosVektor(0).y = mLi.t1 / 2
                mPosVektor(0).z = mLi.k + mLi.H - mLi.O - mLi.P + 10 + mLi.bb1
                mPosVektor(1) = mPosVektor(0) : mPosVektor(1).x = -mPosVektor(1).x
                mPosVektor(2) = mPosVektor(1) : mPosVektor(2).y = -mPosVektor(2).y
                mPosVektor(3) = mPosVektor(2) : mPosVektor(3).x = -mPosVektor(3).x
                mSoliZ = PlaSurProj(4, mPosVektor, -mLi.bb1)
                mPosVektor(5).x = 0
                mPosVektor(5).y = posneg(mi) * (mLi.A / 2)
                mPosVektor(5).z = 0
                RotateObjectAboutZ(mSoliZ, (1 - mi) * Math.PI)
                MoveObject(mSoliZ, mPosVektor(5).x, mPosVektor(5).y, mPosVektor(5).z)
                mSoli2.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, mSoliZ)
                mSoliZ.Dispose()
            Next
        End If

        ' Every part has been united into mSoli2 and its tool disposed, so only the returned solid
        ' remains.
        Li_16_15 = mSoli2
    End Function

    Public Function Li_16_9(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        ' The switch variant uses exactly the Li_16_15 geometry.
        Li_16_9 = Li_16_15(strLiArtikel)
    End Function

    '''Artikel-Nr. 96.x.x1
    Public Function Li_16_25(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        '##############################################################################
        '''# Definition der Boxen
        '''# Stellerkaestchen - Artikel-Nr. 96.x.x2 und 96.x.x6
        Dim mPosVektor(9) As TypeDefs.Vector : Dim mParallel As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        '''#Aufsatzbuechse - Stellerwelle
        Dim mZyl2 As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing : Dim mL2 As Double : Dim mi As Integer : Dim mSoli2 As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim mStrLiLE11Artikel As String : Dim mLe16_25 As New TypeStructs.TYPE16_25 : Dim mLe11 As TypeStructs.TYPE11
        mLe16_25 = GlobalDbVar.DimDataDb.LiDB_GetType16_25(strLiArtikel)
        ' mL2 keeps the incoming LiEMass, which is overwritten for the shaft's Li11 call and
        ' restored after it.
        mL2 = LiEMass
        ' g grows by how far the current length exceeds the table e: with e = 300, LiEMass = 350
        ' and g = 100 it becomes 150, and every later z that uses g follows.
        mLe16_25.g = mLe16_25.g + LiEMass - mLe16_25.e

        mPosVektor(0).x = 0
        mPosVektor(0).y = -mLe16_25.SG / 2
        mPosVektor(0).z = 0
        mPosVektor(1) = mPosVektor(0)
        mPosVektor(1).y = mPosVektor(1).y + mLe16_25.SG
        ' A transverse cylinder of length SG lies along y at the origin; the matching cylinder at
        ' the end sits at z = -LiEMass.
        mParallel = PlaZyl(mPosVektor(0), mPosVektor(1), mLe16_25.r * 2)
        '''#Schieberad Kasten
        mPosVektor(0).x = -mLe16_25.r
        mPosVektor(0).y = -mLe16_25.SG / 2
        mPosVektor(0).z = 0
        mPosVektor(1) = mPosVektor(0)
        mPosVektor(1).x = mPosVektor(1).x + 2 * mLe16_25.r
        mPosVektor(2).x = mLe16_25.D4 / 2
        mPosVektor(2).y = mPosVektor(1).y
        mPosVektor(2).z = -mLe16_25.v
        mPosVektor(3) = mPosVektor(2)
        mPosVektor(3).x = mPosVektor(3).x - mLe16_25.D4
        mPosVektor(4) = mPosVektor(0)
        mPosVektor(4).y = mPosVektor(4).y + mLe16_25.SG

        ' The outline in the x-z plane at y = -SG/2 narrows from 2r wide at z = 0 to D4 wide at z
        ' = -v, and it is extruded SG along y.
        mZyl2 = PlaSurProj(4, mPosVektor, mLe16_25.SG)
        mParallel.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, mZyl2)

        mZyl2.Dispose()

        '''#Steuerflaechevon HP-Anschluss bis Oberkante
        mPosVektor(0).x = 0
        mPosVektor(0).y = 0
        mPosVektor(0).z = -mLe16_25.v
        mPosVektor(1) = mPosVektor(0)
        mPosVektor(1).z = -mLe16_25.j

        ' Stacked cylinders follow downward: size D4 from -v to -j, RD from -j to -j - F, then X1
        ' from -j - g back up to -j - F.
        mZyl2 = PlaZyl(mPosVektor(0), mPosVektor(1), mLe16_25.D4)
        mParallel.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, mZyl2)

        mZyl2.Dispose()
        mPosVektor(0).z = -mLe16_25.j
        mPosVektor(1).z = -mLe16_25.j - mLe16_25.F

        mZyl2 = PlaZyl(mPosVektor(0), mPosVektor(1), mLe16_25.RD)
        mParallel.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, mZyl2)

        mZyl2.Dispose()

        mPosVektor(0).z = -mLe16_25.j - mLe16_25.F
        mPosVektor(0).z = -mLe16_25.j - mLe16_25.g
        ' Point 1 still holds -j - F from the previous cylinder, so this cylinder spans from -j -
        ' g to -j - F.
        mZyl2 = PlaZyl(mPosVektor(0), mPosVektor(1), mLe16_25.X1)
        mParallel.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, mZyl2)
        mZyl2.Dispose()
        'Stellerwelle
        mStrLiLE11Artikel = "11" + Mid(strLiArtikel, 3, 2) + "1" + Mid(strLiArtikel, 6, 1)
        mLe11 = GlobalDbVar.DimDataDb.LiDB_GetType11(mStrLiLE11Artikel)
        LiEMass = mLe11.e - mL2 + mLe16_25.e
        mPosVektor(0).x = 0
        mPosVektor(0).y = 0
        ' The shaft is lowered by j + g plus the type 11 row's x.
        mPosVektor(0).z = -mLe16_25.j - mLe16_25.g - mLe11.x

        mSoli2 = Li11(mStrLiLE11Artikel)
        MoveObject(mSoli2, mPosVektor(0).x, mPosVektor(0).y, mPosVektor(0).z)
        mParallel.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, mSoli2)
        mSoli2.Dispose() : mSoli2 = Nothing
        LiEMass = mL2

        '############################
        '''# Definition des Kastens fuer den Klemmenanschluss
        mPosVektor(0).x = -mLe16_25.h / 2
        ' The box outline is an h by m rectangle at z = 0, and point 4 lies F below it.
        mPosVektor(0).y = -mLe16_25.m / 2
        mPosVektor(0).z = 0
        mPosVektor(1) = mPosVektor(0)
        mPosVektor(1).x = mPosVektor(1).x + mLe16_25.h
        mPosVektor(2) = mPosVektor(1)
        mPosVektor(2).y = mPosVektor(2).y + mLe16_25.m
        mPosVektor(3) = mPosVektor(2)
        mPosVektor(3).x = mPosVektor(0).x
        mPosVektor(4) = mPosVektor(0)
        mPosVektor(4).z = mPosVektor(0).z - mLe16_25.F


        For mi = 0 To 1
            mPosVektor(5).x = 0
            ' Both boxes have their tops at -j - g - h (h of the type 11 row), at posneg(mi) times
            ' (d - m)/2 in y.
            mPosVektor(5).y = posneg(mi) * ((mLe16_25.d - mLe16_25.m) / 2)
            mPosVektor(5).z = -mLe16_25.j - mLe16_25.g - mLe11.h

            mSoli2 = PlaSurProj(4, mPosVektor, mPosVektor(4).z - mPosVektor(0).z)
            MoveObject(mSoli2, mPosVektor(5).x, mPosVektor(5).y, mPosVektor(5).z)

            mParallel.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, mSoli2)

            mSoli2.Dispose()

            mPosVektor(5).x = 0
            mPosVektor(5).y = posneg(mi) * (mLe16_25.d / 2)
            mPosVektor(5).z = -mLe16_25.j - mLe16_25.g - mLe11.h - mLe16_25.F


            ' Below each box hangs a channel of size w by i with thicknesses P and length F - Q,
            ' rotated per side and moved to posneg(mi) times d/2.
            mSoli2 = Uprofile(mLe16_25.w, mLe16_25.i, mLe16_25.P, mLe16_25.P, -mLe16_25.Q + mLe16_25.F)
            RotateObjectAboutZ(mSoli2, (1 - mi) * Math.PI)
            MoveObject(mSoli2, mPosVektor(5).x, mPosVektor(5).y, mPosVektor(5).z)

            mParallel.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, mSoli2)
            mSoli2.Dispose()
        Next

        mPosVektor(0).x = -mLe16_25.w / 2
        mPosVektor(0).y = -(mLe16_25.n / 2)
        ' This w by n plate starts P above the bottom level -j - g - h - k and rises by a.
        mPosVektor(0).z = -mLe16_25.j - mLe16_25.g - mLe11.h - mLe16_25.k + mLe16_25.P

        mPosVektor(1) = mPosVektor(0)
        mPosVektor(1).y = mPosVektor(0).y + mLe16_25.n
        mPosVektor(2) = mPosVektor(1)
        mPosVektor(2).x = mPosVektor(1).x + mLe16_25.w
        mPosVektor(3) = mPosVektor(2)
        mPosVektor(3).y = mPosVektor(0).y
        mPosVektor(4) = mPosVektor(0)
        mPosVektor(4).z = mPosVektor(0).z + mLe16_25.a
        mSoli2 = PlaSurProj(4, mPosVektor, mPosVektor(4).z - mPosVektor(0).z)
        mParallel.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, mSoli2)

        mSoli2.Dispose()

        'Stiftabstand 
        mPosVektor(0).y = -mLe16_25.l / 2
        mPosVektor(0).x = -mLe16_25.k1 / 2
        ' The k1 by l plate fills the P-thick layer from -j - g - h - k upward, directly under the
        ' w by n plate.
        mPosVektor(0).z = -mLe16_25.j - mLe16_25.g - mLe11.h - mLe16_25.k
        mPosVektor(1) = mPosVektor(0)
        mPosVektor(1).x = mPosVektor(0).x + mLe16_25.k1 : mPosVektor(2) = mPosVektor(1)
        mPosVektor(2).y = mPosVektor(1).y + mLe16_25.l
        mPosVektor(3) = mPosVektor(2)
        mPosVektor(3).x = mPosVektor(0).x
        mPosVektor(4) = mPosVektor(0)
        mPosVektor(4).z = mPosVektor(0).z + mLe16_25.P
        mSoli2 = PlaSurProj(4, mPosVektor, mPosVektor(4).z - mPosVektor(0).z)

        mParallel.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, mSoli2)
        mSoli2.Dispose()
        'Ausnehmung Zylinder-Buechse    
        mPosVektor(0).x = -mLe16_25.p1 / 2 : mPosVektor(0).y = -mLe16_25.SG / 2
        ' The web outline in the x-z plane at y = -SG/2 narrows from p1 wide at the bottom plate
        ' level to 2r wide at z = -LiEMass, and it is extruded SG along y.
        mPosVektor(0).z = -mLe16_25.j - mLe16_25.g - mLe11.h - mLe16_25.k
        mPosVektor(1) = mPosVektor(0)
        mPosVektor(1).x = mPosVektor(0).x + mLe16_25.p1
        mPosVektor(2) = mPosVektor(1)
        mPosVektor(2).x = mLe16_25.r
        mPosVektor(2).z = -LiEMass
        mPosVektor(3) = mPosVektor(2) : mPosVektor(3).x = mPosVektor(3).x - 2 * mLe16_25.r
        mPosVektor(4) = mPosVektor(0) : mPosVektor(4).y = mPosVektor(0).y + mLe16_25.SG
        mSoli2 = PlaSurProj(4, mPosVektor, mLe16_25.SG)
        mParallel.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, mSoli2)
        mSoli2.Dispose()
        mPosVektor(0).x = 0
        mPosVektor(0).y = -mLe16_25.SG / 2
        ' This cylinder axis lies exactly LiEMass (the restored length) below the first one; with
        ' LiEMass = 350 it sits at z = -350.
        mPosVektor(0).z = -LiEMass
        mPosVektor(1) = mPosVektor(0)
        mPosVektor(1).y = mPosVektor(1).y + mLe16_25.SG
        mSoli2 = PlaZyl(mPosVektor(0), mPosVektor(1), mLe16_25.r * 2)
        mParallel.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, mSoli2)

        mSoli2.Dispose()

        ' All parts are united into mParallel and their tools are disposed, so the caller receives
        ' a single solid.
        Li_16_25 = mParallel
    End Function

End Module
