''' <summary>
''' Builds AutoCAD 3D solids for the type 12 line support from an article number, reading dimension
''' rows through GlobalDbVar.DimDataDb and uniting the parts into one Solid3d. Li12m stacks an upper
''' part (Li71m, or an eyelet plate), the hanger built from the input article, and a second eyelet
''' plate, moving each down by a running z offset before uniting. Li12 sends an article to
''' Li_12_oese when its fourth character is "9" and to Li_12_haenger otherwise, then attaches xdata.
''' The methods pass values through the shared mZoffset, LiEMass, LiKipp and HaengerN: Li_12_oese
''' sets HaengerN, which Li_12_haenger then uses as chain spacing, and LiKipp = 1 makes Li_12_oese
''' add lug cylinders and shift or flip the plate.
''' </summary>
Module LiType12
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++ function:  Line support (Leitungsauflage)
    '++ input    :  strLiArtikel (item number)
    '++           - type12_9 (Leitungsauflage Oesention)
    '++           - type11: rod LA
    '++ output   :  -
    '++ changes:   -
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function Li12m(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        ' Every tool solid is disposed right after its BoolUnite, so only the returned solid stays
        ' alive and the caller owns it.
        Dim type71Soli As Autodesk.AutoCAD.DatabaseServices.Solid3d : Dim type12LASoli As Autodesk.AutoCAD.DatabaseServices.Solid3d : Dim type12Soli As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim strLI11Artikel As String : Dim lLiArtikel As Long : Dim mZoffsetA As Double : Dim strLiArtikel12_9 As String : Dim strLiArtikel71 As String : Dim BauLaenge12_9a As Double
        Dim mLI11 As TypeStructs.TYPE11 : Dim mLaLi12 As TypeStructs.TYPE12_9 : Dim mLI71C As TypeStructs.TYPE71

        ' mZoffset restarts at zero so the offsets that the Li_12_oese and Li_12_haenger calls
        ' below add to it start fresh; LiEMass is not reset and is shortened in place.
        mZoffset = 0
        type12Soli = Nothing : type12LASoli = Nothing
        ' The type 11 rod article reuses characters 3-4: "912345" gives "112315".
        strLI11Artikel = "11" + Mid(strLiArtikel, 3, 2) + "15"
        lLiArtikel = CLng(strLiArtikel)

        ' For a six-digit article this is the number formed by digits 2 to 4: 919512 - 900000 =
        ' 19512, minus 12 = 19500, divided by 100 = 195.
        BauLaenge12_9a = (lLiArtikel - Int(lLiArtikel / 100000) * 100000 - (lLiArtikel Mod 100)) / 100

        ' Both branches keep the first three characters and append a code starting with "9", so
        ' Li12 always routes strLiArtikel12_9 to Li_12_oese.
        If BauLaenge12_9a = 195 Then
            strLiArtikel12_9 = (Left(strLiArtikel, 3) + "905")
        Else
            strLiArtikel12_9 = (Left(strLiArtikel, 3) + "915")
        End If
        ' Example "912345": characters 3-4 are "23" and digit 2 is 1, so 1 + 4 = 5 and the article
        ' is "712365".
        strLiArtikel71 = "71" + Mid(strLiArtikel, 3, 2) + "6" + CStr(CInt(Mid(strLiArtikel, 2, 1)) + 4)

        mLI11 = GlobalDbVar.DimDataDb.LiDB_GetType11(strLI11Artikel)
        mLaLi12 = GlobalDbVar.DimDataDb.LiDB_GetType12_9(strLiArtikel12_9)
        mLI71C = GlobalDbVar.DimDataDb.LiDB_GetType71(strLiArtikel71)
        ' With LiKipp at 0, an eyelet plate built in the Else branch below gets no lug cylinders
        ' and no shift or flip.
        LiKipp = 0


        If WithType_71_72 Then
            type71Soli = Li71m(strLiArtikel71)
        Else
            ' Besides returning the plate, this call adds the row's w to mZoffset and sets
            ' HaengerN, which the hanger built next uses as chain spacing.
            type71Soli = Li12(strLiArtikel12_9)
        End If
        'Liegenschaftsoberkante
        mZoffsetA = mZoffset
        ' LiEMass is shortened before the hanger is built, so the hanger reads the reduced value;
        ' with w = 20, y = 30 and LiEMass = 600 it becomes 530.
        LiEMass = LiEMass - 2 * mLaLi12.w - mLaLi12.y
        'Type12 unten
        type12LASoli = Li12(strLiArtikel)
        'wenn ganze Typ 12 LA Leitungsauflage montiert wird
        If WithType_71_72 Then
            ' With type 71/72 the hanger offset is replaced by the negated e values of the type 71
            ' and type 11 rows, and the upper plate's offset becomes that value plus the remaining
            ' LiEMass.
            mZoffsetA = -mLI71C.e - mLI11.e
            mZoffset = mZoffsetA + LiEMass
        End If
        ' The hanger moves down by the offset captured before it was built, not by the value
        ' Li_12_haenger left in mZoffset.
        MoveObject(type12LASoli, 0, 0, -mZoffsetA)
        type71Soli.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, type12LASoli)
        type12LASoli.Dispose()
        'Type12_9 LA Typ12 Oeseneinsatz oben einbauen
        LiKipp = 1

        '---------------------
        'Typ12 LA  Einbaulage: LA Oesen oben
        mZoffsetA = mZoffset
        ' LiKipp is now 1, so this plate gets lug cylinders and is raised or flipped by w + y; the
        ' call also adds w to mZoffset again, but the move below uses the value captured just
        ' before.
        type12Soli = Li12(strLiArtikel12_9)
        MoveObject(type12Soli, 0, 0, -mZoffsetA)
        type71Soli.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, type12Soli)
        type12Soli.Dispose()

        ' LiKipp goes back to 0 below so later Li12 calls build the plain plate.
        Li12m = type71Soli
        type71Soli = Nothing
        type12Soli = Nothing
        LiKipp = 0


    End Function

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++ function:  Line support (Leitungsauflage)
    '++ input    :  strLiArtikel (item number)
    '++           - type12_9 (Leitungsauflage Oesention)
    '++           - type11: rod LA
    '++ output   :  -
    '++ changes:   -
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function Li12(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        ' Only the fourth character decides the variant: "912915" goes to Li_12_oese and "912345"
        ' to Li_12_haenger.
        If Mid(strLiArtikel, 4, 1) = "9" Then
            Li12 = Li_12_oese(strLiArtikel)
        Else
            Li12 = Li_12_haenger(strLiArtikel)
        End If
        ' LiEMass recorded here already includes any reduction made by Li_12_haenger.
        Call AddXdataToLISEGApart(Li12, strLiArtikel, LiEMass, -99999, -99999)

    End Function

    ''' <summary>
    ''' The chain count comes from article digit 2, and each chain is a type 11 solid from Li11; if
    ''' that digit is "0" the loop never runs and Nothing is returned.
    ''' </summary>
    Public Function Li_12_haenger(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        '################################################################################
        '''#  Leitungsauflage-Haenger - Artikel-Nr. 91.x.xx / TYP 11 /xx /  TYP 11
        '''# LiType12(91)
        '''# Haengekette und Rohrschelle gleicher Artikel
        '''################################################################################
        Dim mLI11 As TypeStructs.TYPE11
        Dim mPosVektor(7) As TypeDefs.Vector : Dim mAnzahlKetten As Integer : Dim strLiArtikel11 As String : Dim i As Integer
        Dim mSoli2 As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing : Dim mKettenAbstand As Double : Dim mSoliKette As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing

        mAnzahlKetten = CInt(Mid(strLiArtikel, 2, 1))
        strLiArtikel11 = "11" + Mid(strLiArtikel, 3, 2) + "15"
        'Haengekette - Abhaengigkeit zur Ein- Auslaufhoehe (=10% + 20humm)
        mKettenAbstand = HaengerN
        mLI11 = GlobalDbVar.DimDataDb.LiDB_GetType11(strLiArtikel11)
        ' LiEMass loses the rod row's x, and each rod is lowered by the same x.
        LiEMass = LiEMass - mLI11.x
        mPosVektor(0).y = 0
        mPosVektor(0).z = -mLI11.x
        For i = 0 To mAnzahlKetten - 1
            ' The chains are centred on x = 0 with spacing HaengerN: two chains at spacing 100 sit
            ' at -50 and 50, three at -100, 0 and 100.
            mPosVektor(0).x = (((mAnzahlKetten + 1) Mod 2) * mKettenAbstand / 2) - Int(mAnzahlKetten / 2) * mKettenAbstand + i * mKettenAbstand
            mSoliKette = Li11(strLiArtikel11)
            MoveObject(mSoliKette, mPosVektor(0).x, mPosVektor(0).y, mPosVektor(0).z)
            ' The first rod becomes the base solid; later rods are united into it and disposed.
            If mSoli2 Is Nothing Then
                mSoli2 = mSoliKette
            Else
                mSoli2.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, mSoliKette)
                mSoliKette.Dispose()
            End If
        Next
        ' In the Else branch x is added back after being subtracted above, so mZoffset grows by
        ' LiEMass as it was on entry: 500 with x = 40 becomes 460, and mZoffset grows by 500.
        If WithType_71_72 Then
            mZoffset = mZoffset + LiEMass - mLI11.O
        Else
            mZoffset = mZoffset + LiEMass + mLI11.x
        End If

        Li_12_haenger = mSoli2
        mSoli2 = Nothing : mSoliKette = Nothing
    End Function

    '#############################################################################################
    '''Type 12.9
    '''Leitungsauflage - Oesen Artikel-Nr. 91.x.xx
    Public Function Li_12_oese(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        '++ Type 1.2 LA
        ''+ Artikel-Nr. 91.x.xx 
        '#Definition Laschenaufnahme der Haengekette bei Oesenausfuehrung (nachfolgend)
        '# Einbaulage: Oesen oben (TYP 12_9)
        Dim mPosVektor(7) As TypeDefs.Vector : Dim mAnzahlKetten As Integer : Dim i As Integer : Dim mSoli As Autodesk.AutoCAD.DatabaseServices.Solid3d : Dim mSoli2 As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim mLi As TypeStructs.TYPE12_9 : Dim mKettenAbstand As Double
        mLi = GlobalDbVar.DimDataDb.LiDB_GetType12_9(strLiArtikel)

        mPosVektor(0).x = 0
        mPosVektor(0).y = 0
        mPosVektor(0).z = 0
        mAnzahlKetten = CInt(Mid(strLiArtikel, 2, 1))
        ' mZoffset grows by w on every call, whatever LiKipp is.
        mZoffset = mZoffset + mLi.w
        'Haengekette - Abhaengigkeit zur Ein- Auslaufhoehe (=10% + 20humm)
        mKettenAbstand = mLi.n
        ' Li_12_haenger reads HaengerN as its chain spacing, so it depends on the most recent
        ' eyelet plate built.
        HaengerN = mLi.n
        If LiKipp = 1 Then
            'Definition Laschenaufnahme der Haengekette bei Oesenausfuehrung (nachfolgend)
            mPosVektor(0).x = 0
            mPosVektor(0).y = 0
            mPosVektor(0).z = -mLi.w
            mPosVektor(1) = mPosVektor(0)
            ' Each lug cylinder runs from z = -w down by y + 2s; with w = 20, y = 30 and s = 5
            ' that is from -20 to -60.
            mPosVektor(1).z = mPosVektor(1).z - mLi.y - 2 * mLi.s
            For i = 0 To mAnzahlKetten - 1
                ' This uses the same centring formula as the hanger chains, so lugs and chains
                ' line up in x.
                Dim xOffset As Double = (((mAnzahlKetten + 1) Mod 2) * mKettenAbstand / 2) - Int(mAnzahlKetten / 2) * mKettenAbstand + i * mKettenAbstand
                mSoli = PlaZyl(mPosVektor(0), mPosVektor(1), mLi.D2)
                MoveObject(mSoli, xOffset, 0, 0)
                If mSoli2 Is Nothing Then
                    mSoli2 = mSoli
                Else
                    mSoli2.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, mSoli)
                    mSoli.Dispose()

                End If
            Next
        End If
        ' The base plate outline is an l by B rectangle centred on the origin at z = -w, and point
        ' 4 sits s above point 0 to give a plate of thickness s.
        mPosVektor(0).x = -(mLi.l / 2)
        mPosVektor(0).y = -(mLi.B / 2)
        mPosVektor(0).z = -mLi.w
        mPosVektor(1) = mPosVektor(0)
        mPosVektor(1).x = mPosVektor(1).x + mLi.l
        mPosVektor(2) = mPosVektor(1)
        mPosVektor(2).y = mPosVektor(2).y + mLi.B
        mPosVektor(3) = mPosVektor(2)
        mPosVektor(3).x = mPosVektor(0).x
        mPosVektor(4) = mPosVektor(0)
        mPosVektor(4).z = mPosVektor(4).z + mLi.s
        ' The first argument is the number of outline points; the point at that index lies one
        ' extrusion distance from point 0.
        mSoli = PlaSurProj(4, mPosVektor, mPosVektor(4).z - mPosVektor(0).z)
        If mSoli2 Is Nothing Then
            mSoli2 = mSoli
        Else
            mSoli2.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, mSoli)
            mSoli.Dispose()
        End If
        'Versteifung

        '#######
        '#Versteifung
        mPosVektor(0).x = -mLi.B / 2
        ' The stiffener outline lies in the x-z plane at y = -s/2: it narrows from width l between
        ' z = -w + s and -w + 4s to width B at z = r, and point 6 lies s further in y, centring
        ' the stiffener on y = 0.
        mPosVektor(0).y = -mLi.s / 2
        mPosVektor(0).z = mLi.r
        mPosVektor(1).x = -mLi.l / 2
        mPosVektor(1).y = -mLi.s / 2
        mPosVektor(1).z = -mLi.w + 4 * mLi.s
        mPosVektor(2) = mPosVektor(1)
        mPosVektor(2).z = mPosVektor(2).z - 3 * mLi.s
        mPosVektor(3) = mPosVektor(2)
        mPosVektor(3).x = mPosVektor(3).x + mLi.l
        mPosVektor(4) = mPosVektor(1)
        mPosVektor(4).x = mPosVektor(4).x + mLi.l
        mPosVektor(5) = mPosVektor(0)
        mPosVektor(5).x = mPosVektor(5).x + mLi.B
        mPosVektor(6) = mPosVektor(0)
        mPosVektor(6).y = mPosVektor(6).y + mLi.s
        mSoli = PlaSurProj(6, mPosVektor, mPosVektor(6).y - mPosVektor(0).y)
        ' No Nothing check is needed here because the base plate above always sets mSoli2.
        mSoli2.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, mSoli)
        mSoli.Dispose()
        If LiKipp = 1 Then
            'wenn Einbau ueber Kopf ist
            If insertPartManual = True Then
                ' Rotating about X by pi maps z to -z, and the plate is then lowered by w + y;
                ' without manual insertion it is only raised by w + y.
                RotateObjectAboutX(mSoli2, Math.PI)
                MoveObject(mSoli2, 0, 0, -(mLi.w + mLi.y))
            Else
                MoveObject(mSoli2, 0, 0, (mLi.w + mLi.y))
            End If
        End If

        Li_12_oese = mSoli2
        mSoli2 = Nothing : mSoli = Nothing
    End Function


End Module
