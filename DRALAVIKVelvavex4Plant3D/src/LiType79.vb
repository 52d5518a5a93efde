' Builds the 3D solids for the type-79 article family: Li79 reads the sixth character of the
' article code, and for 9 and 7 also the fifth, and hands the code to one of six builders, each
' returning one Solid3d. Most builders create box or profile pieces with PlaSurProj, or cylinders
' with PlaZyl, unite each into a base solid and dispose the merged piece at once. The builders
' read and write the module-level LiEMass, LiBreiteEing and insertPartManual. Li_79_15 and
' Hängertraverse set LiEMass to computed values around nested builder calls and restore the
' caller's value afterwards. Li_79_19 and Li_79_17 build a bracket solid and pass it to
' Hängertraverse, which adds two mirrored hanger sets and a traverse; every builder tags its
' result through AddXdataToLISEGApart with the original article code.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Module LiType79

    ''' <summary>
    ''' Chooses a builder from the sixth character, with characters 5–6 splitting cases 9 and 7:
    ''' "39" or "89" go to Li_79_34_39 while "19" goes to Li_79_19, and "17" or "27" go to Li_79_17
    ''' while "37" goes to Li_79_37. Any other digit than 1, 4, 5, 7 or 9 shows a critical message
    ''' and yields Nothing, so callers must handle a missing solid.
    ''' </summary>
    Public Function Li79(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Select Case CInt(Mid(strLiArtikel, 6, 1))
            Case 1
                Li79 = Li_79_11(strLiArtikel)
            Case 4
                Li79 = Li_79_34_39(strLiArtikel)
            Case 9
                If Mid(strLiArtikel, 5, 2) = "39" Or Mid(strLiArtikel, 5, 2) = "89" Then
                    Li79 = Li_79_34_39(strLiArtikel)
                Else
                    Li79 = Li_79_19(strLiArtikel)
                End If
            Case 5
                Li79 = Li_79_15(strLiArtikel)
            Case 7
                If Mid(strLiArtikel, 5, 2) = "17" Or Mid(strLiArtikel, 5, 2) = "27" Then
                    Li79 = Li_79_17(strLiArtikel)
                Else
                    Li79 = Li_79_37(strLiArtikel)
                End If

            Case Else
                MsgBox(String.Format(My.Resources.Unknown_Type_0, strLiArtikel), vbCritical)
                Return Nothing

        End Select

    End Function

    ''' <summary>
    ''' For each of two sides i it adds two flanges and a web, then a plate centred on y =
    ''' -(LiBreiteEing/2)*posneg(i); a centre plate follows when Q and P are both non-zero. All
    ''' heights come from the record's e, not from LiEMass.
    ''' </summary>
    Public Function Li_79_34_39(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim vectors(15) As TypeDefs.Vector
        Dim i, j As Integer
        Dim PlatteObj, currentObj As Autodesk.AutoCAD.DatabaseServices.Solid3d
        ' Starts empty so the first flange becomes the base solid; every later union in this
        ' method assumes it was set by that first pass.
        PlatteObj = Nothing
        currentObj = Nothing
        Dim DimTYPE79_34_39 = DimDataDb.LiDB_GetType79_34_39(strLiArtikel, LiBreiteEing)

        ' Only the global changes here and it is not restored; the geometry below reads e from the
        ' record directly.
        If insertPartManual = True Then LiEMass = DimTYPE79_34_39.e

        For i = 0 To 1

            For j = 0 To 1

                ' Flange rectangle in a plane of constant z: x runs from -B/2*posneg(i) over v, y
                ' spans the width plus w on each side. With posneg(j) equal to 1 the plane is z =
                ' e with depth -t; with -1 it is z = e - U with depth +t, so both flanges stay
                ' inside height U. For example e = 100, U = 40, t = 5 gives plates from 95 to 100
                ' and from 60 to 65.
                With vectors(0)
                    .x = -DimTYPE79_34_39.B / 2 * posneg(i)
                    .y = -LiBreiteEing / 2 - DimTYPE79_34_39.w
                    .z = DimTYPE79_34_39.e - DimTYPE79_34_39.U / 2 + DimTYPE79_34_39.U / 2 * posneg(j)
                End With
                vectors(1) = vectors(0)
                With vectors(1)
                    .x = vectors(0).x + DimTYPE79_34_39.v * posneg(i)
                End With
                vectors(2) = vectors(1)
                With vectors(2)
                    .y = vectors(1).y + LiBreiteEing + 2 * DimTYPE79_34_39.w
                End With
                vectors(3) = vectors(2)
                With vectors(3)
                    .x = vectors(0).x
                End With
                vectors(4) = vectors(0)
                With vectors(4)
                    .z = vectors(0).z - DimTYPE79_34_39.t * posneg(j)
                End With
                ' vectors(4) differs from vectors(0) only in z, so the last argument is that
                ' signed z offset.
                currentObj = PlaSurProj(4, vectors, vectors(4).z - vectors(0).z)
                ' Later pieces are united into PlatteObj and then disposed, since their volume is
                ' now part of the base solid.
                If PlatteObj Is Nothing Then
                    PlatteObj = currentObj
                Else
                    PlatteObj.BooleanOperation(BooleanOperationType.BoolUnite, currentObj)
                    currentObj.Dispose()
                End If
            Next

            ' Web of thickness t lying within the flange width, flush with its inner edge, filling
            ' the height from e - t down to e - U + t between the two flanges.
            With vectors(0)
                .x = -(DimTYPE79_34_39.B / 2 - DimTYPE79_34_39.v) * posneg(i)
                .y = -LiBreiteEing / 2 - DimTYPE79_34_39.w
                .z = DimTYPE79_34_39.e - DimTYPE79_34_39.t
            End With
            vectors(1) = vectors(0)
            With vectors(1)
                .x = vectors(0).x - DimTYPE79_34_39.t * posneg(i)
            End With
            vectors(2) = vectors(1)
            With vectors(2)
                .y = vectors(1).y + LiBreiteEing + 2 * DimTYPE79_34_39.w
            End With
            vectors(3) = vectors(2)
            With vectors(3)
                .x = vectors(0).x
            End With
            vectors(4) = vectors(0)
            With vectors(4)
                .z = vectors(0).z - (DimTYPE79_34_39.U - 2 * DimTYPE79_34_39.t)
            End With
            currentObj = PlaSurProj(4, vectors, vectors(4).z - vectors(0).z)
            ' Relies on PlatteObj having been set during the first pass of the inner loop.
            PlatteObj.BooleanOperation(BooleanOperationType.BoolUnite, currentObj)
            currentObj.Dispose()

            ' Plate of length c centred on x = 0 and width s centred on y =
            ' -(LiBreiteEing/2)*posneg(i); its z start and depth use posneg(False) with the
            ' opposite signs of the centre plate below.
            With vectors(0)
                .x = -DimTYPE79_34_39.c / 2
                .y = -(LiBreiteEing / 2 + DimTYPE79_34_39.s / 2) * posneg(i)
                .z = DimTYPE79_34_39.e - DimTYPE79_34_39.U / 2 + (DimTYPE79_34_39.U / 2 - DimTYPE79_34_39.t) * -posneg(False)
            End With
            vectors(1) = vectors(0)
            With vectors(1)
                .x = vectors(0).x + DimTYPE79_34_39.c
            End With
            vectors(2) = vectors(1)
            With vectors(2)
                .y = vectors(1).y + DimTYPE79_34_39.s * posneg(i)
            End With
            vectors(3) = vectors(2)
            With vectors(3)
                .x = vectors(0).x
            End With
            vectors(4) = vectors(0)
            With vectors(4)
                .z = vectors(0).z + (DimTYPE79_34_39.r - DimTYPE79_34_39.t) * posneg(False)
            End With
            currentObj = PlaSurProj(4, vectors, vectors(4).z - vectors(0).z)
            PlatteObj.BooleanOperation(BooleanOperationType.BoolUnite, currentObj)
            currentObj.Dispose()

        Next

        ' P only takes part in this condition; the centre plate spans Q centred on y = 0, and its
        ' z start mirrors the side plates about e - U/2 with an opposite-signed depth.
        If DimTYPE79_34_39.Q <> 0 And DimTYPE79_34_39.P <> 0 Then
            With vectors(0)
                .x = -DimTYPE79_34_39.c / 2
                .y = -DimTYPE79_34_39.Q / 2
                .z = DimTYPE79_34_39.e - DimTYPE79_34_39.U / 2 + (DimTYPE79_34_39.U / 2 - DimTYPE79_34_39.t) * posneg(False)
            End With
            vectors(1) = vectors(0)
            With vectors(1)
                .x = vectors(0).x + DimTYPE79_34_39.c
            End With
            vectors(2) = vectors(1)
            With vectors(2)
                .y = vectors(1).y + DimTYPE79_34_39.Q
            End With
            vectors(3) = vectors(2)
            With vectors(3)
                .x = vectors(0).x
            End With
            vectors(4) = vectors(0)
            With vectors(4)
                .z = vectors(0).z - (DimTYPE79_34_39.r - DimTYPE79_34_39.t) * posneg(False)
            End With
            currentObj = PlaSurProj(4, vectors, vectors(4).z - vectors(0).z)
            PlatteObj.BooleanOperation(BooleanOperationType.BoolUnite, currentObj)
            currentObj.Dispose()
        End If

        ' -99999 goes in the E slot here, whereas Li_79_15 and Li_79_11 pass LiEMass.
        AddXdataToLISEGApart(PlatteObj, strLiArtikel, -99999, LiBreiteEing, -99999)

        Return PlatteObj

    End Function


    ''' <summary>
    ''' Builds two type-11 parts from a derived article code and places them at y = ±LiBreiteEing/2,
    ''' then adds Querplatten and Längsplatten at both x ends and two traverses with flanges at y =
    ''' 50*posneg(i). The original article code and LiEMass are restored before the plates are
    ''' built, so plate heights use the caller's LiEMass.
    ''' </summary>
    Public Function Li_79_15(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim vectors(15) As TypeDefs.Vector
        Dim i, j As Integer
        Dim TempObj, TestObj As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim old_E As Double
        Dim strTemp = strLiArtikel
        Dim DimTYPE11 As TypeStructs.TYPE11
        Dim DimTYPE79_15 = DimDataDb.LiDB_GetType79_15(strLiArtikel, LiBreiteEing)

        ' Saved so it can be restored once the type-11 parts have been built and placed with the
        ' shifted value.
        old_E = LiEMass

        ' Rewrites the article into a type-11 code from characters 3–6: "C" or "D" at position 3
        ' forces a final "9", and "7" at position 5 becomes "6". For example "792375" becomes
        ' "112365", "79C115" becomes "11C119", "79C175" becomes "11C169" and "792315" becomes
        ' "112315".
        If Mid(strLiArtikel, 3, 1) <> "C" And Mid(strLiArtikel, 3, 1) <> "D" And Mid(strLiArtikel, 5, 1) = "7" Then
            strLiArtikel = "11" & Mid(strLiArtikel, 3, 2) & "6" & Mid(strLiArtikel, 6, 1)
        ElseIf (Mid(strLiArtikel, 3, 1) = "C" Or Mid(strLiArtikel, 3, 1) = "D") And Mid(strLiArtikel, 5, 1) <> "7" Then
            strLiArtikel = "11" & Mid(strLiArtikel, 3, 2) & Mid(strLiArtikel, 5, 1) & "9"
        ElseIf (Mid(strLiArtikel, 3, 1) = "C" Or Mid(strLiArtikel, 3, 1) = "D") And Mid(strLiArtikel, 5, 1) = "7" Then
            strLiArtikel = "11" & Mid(strLiArtikel, 3, 2) & "69"
        Else
            strLiArtikel = "11" & Mid(strLiArtikel, 3, 4)
        End If

        DimTYPE11 = DimDataDb.LiDB_GetType11(strLiArtikel)

        ' Shifts E by the difference of both records' e values; LiEMass 500, type-79 e 200 and
        ' type-11 e 150 give 450.
        LiEMass = DimTYPE11.e + (LiEMass - DimTYPE79_15.e)

        ' Li11 runs while LiEMass holds the shifted value; the part is turned before cloning so
        ' both copies share the orientation.
        TempObj = Li11(strLiArtikel)
        RotateObjectAboutZ(TempObj, Math.PI / 2)
        RotateObjectAboutX(TempObj, Math.PI)
        TestObj = TempObj.Clone()
        ' Both moves still use the shifted LiEMass, so they must come before the restore below.
        MoveObject(TempObj, 0, LiBreiteEing / 2, -LiEMass)
        MoveObject(TestObj, 0, -LiBreiteEing / 2, -LiEMass)

        ' From here on, the plates and the Xdata use the caller's article code and E.
        strLiArtikel = strTemp
        LiEMass = old_E

        TempObj.BooleanOperation(BooleanOperationType.BoolUnite, TestObj)
        TestObj.Dispose()

        For i = 0 To 1

            ' Querplatte in the plane x = a/2*posneg(i), spanning y from -(LiBreiteEing + B)/2 to
            ' +(LiBreiteEing + B)/2 and z from -LiEMass down by PH; vectors(4) moves only in x, so
            ' the last argument is PD*posneg(i).
            With vectors(0)
                .x = DimTYPE11.a / 2 * posneg(i)
                .y = -LiBreiteEing / 2 - DimTYPE79_15.B / 2
                .z = -LiEMass
            End With

            'Querplatte
            vectors(1) = vectors(0)
            With vectors(1)
                .y = vectors(1).y + LiBreiteEing + DimTYPE79_15.B
            End With
            vectors(2) = vectors(1)
            With vectors(2)
                .z = vectors(2).z - DimTYPE79_15.PH
            End With
            vectors(3) = vectors(2)
            With vectors(3)
                .y = vectors(0).y
            End With
            vectors(4) = vectors(0)
            With vectors(4)
                .x = vectors(4).x + DimTYPE79_15.PD * posneg(i)
            End With

            TestObj = PlaSurProj(4, vectors, vectors(4).x - vectors(0).x)

            TempObj.BooleanOperation(BooleanOperationType.BoolUnite, TestObj)
            TestObj.Dispose()

            ' Längsplatten at the top (j = 0, z = -LiEMass) and bottom (j = 1, z = -LiEMass - PH),
            ' each PD high in z with sign posneg(j) and reaching PB along x from the Querplatte's
            ' plane.
            For j = 0 To 1
                'Längsplatte
                With vectors(0)
                    .x = DimTYPE11.a / 2 * posneg(i)
                    .y = -LiBreiteEing / 2 - DimTYPE79_15.B / 2
                    .z = -LiEMass - DimTYPE79_15.PH * j
                End With

                vectors(1) = vectors(0)
                With vectors(1)
                    .y = vectors(1).y + LiBreiteEing + DimTYPE79_15.B
                End With
                vectors(2) = vectors(1)
                With vectors(2)
                    .z = vectors(2).z + DimTYPE79_15.PD * posneg(j)
                End With
                vectors(3) = vectors(2)
                With vectors(3)
                    .y = vectors(0).y
                End With
                vectors(4) = vectors(0)
                With vectors(4)
                    .x = vectors(4).x + DimTYPE79_15.PB * posneg(i)
                End With

                TestObj = PlaSurProj(4, vectors, vectors(4).x - vectors(0).x)

                TempObj.BooleanOperation(BooleanOperationType.BoolUnite, TestObj)
                TestObj.Dispose()


            Next


        Next

        'Traversen
        For i = 0 To 1

            ' Traverse web across x from -a/2 to a/2 at y = 50*posneg(i), T3PH high below -LiEMass
            ' and T3PD along y; the inner loop adds top and bottom flanges T3PB wide in y, built
            ' the same way as the Längsplatten.
            With vectors(0)
                .x = -DimTYPE11.a / 2
                .y = 50 * posneg(i)
                .z = -LiEMass
            End With

            vectors(1) = vectors(0)
            With vectors(1)
                .x = vectors(1).x + DimTYPE11.a
            End With
            vectors(2) = vectors(1)
            With vectors(2)
                .z = vectors(2).z - DimTYPE79_15.T3PH
            End With
            vectors(3) = vectors(2)
            With vectors(3)
                .x = vectors(0).x
            End With
            vectors(4) = vectors(0)
            With vectors(4)
                .y = vectors(4).y + DimTYPE79_15.T3PD * posneg(i)
            End With

            TestObj = PlaSurProj(4, vectors, vectors(4).y - vectors(0).y)

            TempObj.BooleanOperation(BooleanOperationType.BoolUnite, TestObj)
            TestObj.Dispose()

            For j = 0 To 1

                With vectors(0)
                    .x = -DimTYPE11.a / 2
                    .y = 50 * posneg(i)
                    .z = -LiEMass - DimTYPE79_15.T3PH * j
                End With

                vectors(1) = vectors(0)
                With vectors(1)
                    .x = vectors(1).x + DimTYPE11.a
                End With
                vectors(2) = vectors(1)
                With vectors(2)
                    .z = vectors(2).z + DimTYPE79_15.T3PD * posneg(j)
                End With
                vectors(3) = vectors(2)
                With vectors(3)
                    .x = vectors(0).x
                End With
                vectors(4) = vectors(0)
                With vectors(4)
                    .y = vectors(4).y + DimTYPE79_15.T3PB * posneg(i)
                End With

                TestObj = PlaSurProj(4, vectors, vectors(4).y - vectors(0).y)

                TempObj.BooleanOperation(BooleanOperationType.BoolUnite, TestObj)
                TestObj.Dispose()

            Next

        Next

        AddXdataToLISEGApart(TempObj, strLiArtikel, LiEMass, LiBreiteEing, -99999)
        Return TempObj
    End Function

    ''' <summary>
    ''' Builds an I-shaped body of depth U below -LiEMass, every piece running the full width
    ''' LiBreiteEing in y: top and bottom plates U/10 thick, a centre web a/10 wide, and two stacked
    ''' cylinders at each end. It never changes LiEMass. For U = 100 and LiEMass = 300 the top plate
    ''' spans z -300 to -310, the bottom plate -400 to -390 and the web -310 to -400.
    ''' </summary>
    Public Function Li_79_11(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim vectors(15) As TypeDefs.Vector
        Dim i As Integer
        Dim DestObj, TestObj As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim DimTYPE79_11 = DimDataDb.LiDB_GetType79_11(strLiArtikel, LiBreiteEing)


        With vectors(0)
            .x = -DimTYPE79_11.a / 2
            .y = -LiBreiteEing / 2
            .z = -LiEMass
        End With

        vectors(1) = vectors(0)
        With vectors(1)
            .x = vectors(0).x + DimTYPE79_11.a
        End With
        vectors(2) = vectors(1)
        With vectors(2)
            .y = vectors(1).y + LiBreiteEing
        End With
        vectors(3) = vectors(2)
        With vectors(3)
            .x = vectors(0).x
        End With
        vectors(4) = vectors(0)
        With vectors(4)
            .z = vectors(0).z - DimTYPE79_11.U / 10     'Wartezone
        End With

        DestObj = PlaSurProj(4, vectors, vectors(4).z - vectors(0).z)


        With vectors(0)
            .x = -DimTYPE79_11.a / 2
            .y = -LiBreiteEing / 2
            .z = -LiEMass - DimTYPE79_11.U
        End With
        vectors(1) = vectors(0)
        With vectors(1)
            .x = vectors(0).x + DimTYPE79_11.a
        End With
        vectors(2) = vectors(1)
        With vectors(2)
            .y = vectors(1).y + LiBreiteEing
        End With
        vectors(3) = vectors(2)
        With vectors(3)
            .x = vectors(0).x
        End With
        vectors(4) = vectors(0)
        With vectors(4)
            .z = vectors(0).z + DimTYPE79_11.U / 10
        End With

        TestObj = PlaSurProj(4, vectors, vectors(4).z - vectors(0).z)


        DestObj.BooleanOperation(BooleanOperationType.BoolUnite, TestObj)
        TestObj.Dispose()

        'Wartezone
        With vectors(0)
            .x = -DimTYPE79_11.a / 20
            .y = -LiBreiteEing / 2
            .z = -LiEMass - DimTYPE79_11.U / 10
        End With
        vectors(1) = vectors(0)
        With vectors(1)
            .x = vectors(0).x + DimTYPE79_11.a / 10
        End With
        vectors(2) = vectors(1)
        With vectors(2)
            .y = vectors(1).y + LiBreiteEing
        End With
        vectors(3) = vectors(2)
        With vectors(3)
            .x = vectors(0).x
        End With
        vectors(4) = vectors(0)
        With vectors(4)
            ' Depth U - U/10 takes the web from the top plate's underside down to -LiEMass - U,
            ' overlapping the bottom plate.
            .z = vectors(0).z - DimTYPE79_11.U + DimTYPE79_11.U / 10
        End With

        TestObj = PlaSurProj(4, vectors, vectors(4).z - vectors(0).z)

        DestObj.BooleanOperation(BooleanOperationType.BoolUnite, TestObj)
        TestObj.Dispose()


        'Bohrungen
        For i = 0 To 1

            ' i = 0 and 1 give y = -LiBreiteEing/2 and +LiBreiteEing/2. The first cylinder runs
            ' from z = x of the record to -LiEMass + H1 with size argument a/2, the second from
            ' there to -h with a, so they meet at -LiEMass + H1.
            With vectors(0)
                .x = 0
                .y = -LiBreiteEing / 2 + i * LiBreiteEing
                .z = DimTYPE79_11.x
            End With
            vectors(1) = vectors(0)
            With vectors(1)
                .z = -LiEMass + DimTYPE79_11.H1
            End With
            TestObj = PlaZyl(vectors(0), vectors(1), DimTYPE79_11.a / 2)

            DestObj.BooleanOperation(BooleanOperationType.BoolUnite, TestObj)
            TestObj.Dispose()

            With vectors(0)
                .x = 0
                .y = -LiBreiteEing / 2 + i * LiBreiteEing
                .z = -LiEMass + DimTYPE79_11.H1
            End With
            vectors(1) = vectors(0)
            With vectors(1)
                .z = -DimTYPE79_11.h
            End With
            TestObj = PlaZyl(vectors(0), vectors(1), DimTYPE79_11.a)

            DestObj.BooleanOperation(BooleanOperationType.BoolUnite, TestObj)
            TestObj.Dispose()

        Next

        AddXdataToLISEGApart(DestObj, strLiArtikel, LiEMass, LiBreiteEing, -99999)

        Return DestObj
    End Function

    ''' <summary>
    ''' For each side y = ±LiBreiteEing/2 it unites a copy of the bracket, a Li65 part and a Li61
    ''' part turned 180° about X, then adds the Li_79_34_39 traverse on the centre line. It takes
    ''' ownership of Hänger and disposes it after cloning. LiEMass and insertPartManual are set per
    ''' nested call, and LiEMass is back at the caller's value at the end.
    ''' </summary>
    Private Function Hängertraverse(ByVal strLiArtikel As String,
                                    ByVal Hänger_E As Double, ByVal Hänger_X As Double,
                                    ByVal Hänger As Autodesk.AutoCAD.DatabaseServices.Solid3d) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim Bemassung, lokale_E, Platten_E, Höhe As Double
        Dim vectors(15) As TypeDefs.Vector
        Dim pos As TypeDefs.Vector
        Dim j As Integer
        Dim Hänger2, Hänger1 As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Hänger1 = Nothing
        Hänger2 = Nothing
        Dim old_E, Tmp_E, V1212_E_Mass, old_X As Double
        Dim Traverse_Z As Double = 0
        Dim strTemp As String
        Dim old_insertPartManual As Integer
        old_insertPartManual = insertPartManual
        strTemp = strLiArtikel
        Dim DimTYPE79_19 = DimDataDb.LiDB_GetType79_19(strLiArtikel, LiBreiteEing)
        Dim DimTYPE61 As TypeStructs.TYPE61
        Dim DimTYPE79_34_39 As TypeStructs.TYPE79_34_39
        Dim new_LiArtikel, V129_Artikel, V1212_Artikel, Traversen_Artikel As String
        old_E = LiEMass
        ' Tmp_E is how far the caller's E exceeds the record's e, and lokale_E carries that offset
        ' onto the bracket's own E: old_E 500, e 200 and Hänger_E 150 give Tmp_E 300 and lokale_E
        ' 450.
        Tmp_E = old_E - DimTYPE79_19.e

        lokale_E = Hänger_E + Tmp_E
        Dim Ausblenden As Double = 0
        ' Type-67 code from characters 3–4 with suffix "19" for C/D sizes or "13" otherwise, and a
        ' "1" at position 3 replaced by "2": "791419" gives "671413", then "672413".
        V129_Artikel = "67" & Mid(strTemp, 3, 2)
        If Mid(V129_Artikel, 3, 1) = "C" Or Mid(V129_Artikel, 3, 1) = "D" Then
            V129_Artikel = V129_Artikel & "19"
        Else
            V129_Artikel = V129_Artikel & "13"
        End If
        If Mid(V129_Artikel, 3, 1) = "1" Then
            V129_Artikel = Left(V129_Artikel, 2) & "2" & Mid(V129_Artikel, 4, 3)
        End If

        ' With lokale_E 450 and Hänger_X 20, Höhe is -430.
        Höhe = -lokale_E + Hänger_X
        pos.z = Traverse_Z

        ' Type-61 code from character 3 plus "9" and suffix "19" or "12", with the same "1" to "2"
        ' swap at position 3: "791419" gives "611912", then "612912".
        V1212_Artikel = "61" & Mid(strLiArtikel, 3, 1) & "9"
        If Mid(V1212_Artikel, 3, 1) = "C" Or Mid(V1212_Artikel, 3, 1) = "D" Then
            V1212_Artikel = V1212_Artikel & "19"
        Else
            V1212_Artikel = V1212_Artikel & "12"
        End If
        If Mid(V1212_Artikel, 3, 1) = "1" Then
            V1212_Artikel = Left(V1212_Artikel, 2) & "2" & Mid(V1212_Artikel, 4, 3)
        End If
        DimTYPE61 = DimDataDb.LiDB_GetType61(V1212_Artikel)

        V1212_E_Mass = DimTYPE61.e

        new_LiArtikel = Mid(strTemp, 3, 1)
        ' This maps the size character to two characters of the traverse code. Characters not
        ' listed keep their single character, so Traversen_Artikel is then one character
        ' shorter.
        Select Case new_LiArtikel
            Case "C", "D"
                new_LiArtikel = "22"
            Case "1"
                new_LiArtikel = "22"
            Case "2"
                new_LiArtikel = "32"
            Case "3"
                new_LiArtikel = "42"
            Case "4"
                new_LiArtikel = "52"
            Case "5"
                new_LiArtikel = "62"
            Case "6"
                new_LiArtikel = "82"
            Case "7"
                new_LiArtikel = "92"
            Case "8"
                new_LiArtikel = "92"
            Case "9"
                new_LiArtikel = "10"
        End Select
        ' With character 3 equal to "4" the traverse code is "795234".
        Traversen_Artikel = "79" & new_LiArtikel & "34"
        DimTYPE79_34_39 = DimDataDb.LiDB_GetType79_34_39(Traversen_Artikel, LiBreiteEing)
        ' These values come from old_E and the traverse e: old_E 500, e 60 and Höhe -430 give
        ' old_X -560, Bemassung -60, Traverse_Z -440 and Platten_E 10.
        old_X = -old_E - DimTYPE79_34_39.e
        Bemassung = -DimTYPE79_34_39.e

        Traverse_Z = -old_E + DimTYPE79_34_39.e
        Platten_E = Höhe - Traverse_Z

        pos.x = 0

        For j = 0 To 1



            ' j = 0 and 1 place one set per side at y = posneg(j)*LiBreiteEing/2; the bracket copy
            ' moves only in y because Ausblenden stays 0.
            pos.y = posneg(j) * LiBreiteEing / 2
            LiEMass = lokale_E
            pos.z = Ausblenden
            Hänger2 = Hänger.Clone()
            MoveObject(Hänger2, pos.x, pos.y, pos.z)
            If Hänger1 Is Nothing Then 'Bei Inlineteile wird in der Initialisierung ein weirer Hänger geholt
                Hänger1 = Hänger2
            Else
                Hänger1.BooleanOperation(BooleanOperationType.BoolUnite, Hänger2)
                Hänger2.Dispose()
            End If

            ' Li65 is built with insertPartManual 0 and LiEMass = Platten_E and placed at z =
            ' Höhe; insertPartManual returns to the caller's value before Li61 is built.
            insertPartManual = 0
            LiEMass = Platten_E
            pos.z = Höhe
            Hänger2 = Li65(V129_Artikel)
            MoveObject(Hänger2, pos.x, pos.y, pos.z)
            Hänger1.BooleanOperation(BooleanOperationType.BoolUnite, Hänger2)
            Hänger2.Dispose()

            insertPartManual = old_insertPartManual
            ' Li61 gets the type-61 record's e as LiEMass and is placed upside down at Traverse_Z.
            LiEMass = V1212_E_Mass
            pos.z = Traverse_Z
            Hänger2 = Li61(V1212_Artikel)
            RotateObjectAboutX(Hänger2, Math.PI)
            MoveObject(Hänger2, pos.x, pos.y, pos.z)
            Hänger1.BooleanOperation(BooleanOperationType.BoolUnite, Hänger2)
            Hänger2.Dispose()


        Next
        ' Only clones were united, so the caller's bracket is disposed here.
        Hänger.Dispose()


        ' LiEMass is -e when Li_79_34_39 starts, which overwrites it with e when insertPartManual
        ' equals True; the traverse is placed on y = 0 at z = old_X.
        LiEMass = Bemassung
        pos.y = 0
        pos.z = old_X
        Hänger2 = Li_79_34_39(Traversen_Artikel)
        MoveObject(Hänger2, pos.x, pos.y, pos.z)
        Hänger1.BooleanOperation(BooleanOperationType.BoolUnite, Hänger2)
        Hänger2.Dispose()

        strLiArtikel = strTemp
        LiEMass = old_E
        AddXdataToLISEGApart(Hänger1, strLiArtikel, LiEMass, LiBreiteEing, -99999)

        Return Hänger1
    End Function

    ''' <summary>
    ''' Builds a type-21 bracket from "21" plus characters 3–4 with suffix "19" for C/D sizes or
    ''' "18" otherwise, and passes it with its e and x to Hängertraverse, which disposes it. For
    ''' "791419" the bracket code is "211418".
    ''' </summary>
    Public Function Li_79_19(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim Digits As String
        Digits = "21" & Mid(strLiArtikel, 3, 2)
        If Mid(Digits, 3, 1) = "C" Or Mid(Digits, 3, 1) = "D" Then
            Digits = Digits & "19" 'Bügel Alu oder runder Rundstahlbügel
        Else
            Digits = Digits & "18" 'Spannrahmenbügel
        End If

        Dim DimTYPE21 = DimDataDb.LiDB_GetType21(Digits)
        Dim Bügel As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Bügel = Li21(Digits)
        Li_79_19 = Hängertraverse(strLiArtikel, DimTYPE21.e, DimTYPE21.x, Bügel)
    End Function

    ''' <summary>
    ''' Builds a type-18 bracket from "18" plus characters 3–6, so "791417" gives "181417", and
    ''' passes it with its E and x to Hängertraverse, which disposes it.
    ''' </summary>
    Public Function Li_79_17(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim Digits As String
        Digits = "18" & Mid(strLiArtikel, 3, 2) & Mid(strLiArtikel, 5, 2)
        Dim DimTYPE18 = DimDataDb.LiDB_GetType18(Digits)
        Dim Bügel As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Bügel = Li18(Digits)
        RotateObjectAboutZ(Bügel, Math.PI / 2) 'Um 90 Grad drehen, damit der Bügel die Traverse umfasst

        Li_79_17 = Hängertraverse(strLiArtikel, DimTYPE18.E, DimTYPE18.x, Bügel)
    End Function

    ''' <summary>
    ''' Builds a single angle profile: six points in a plane of constant y form an L with legs a and
    ''' thickness s, its corner at x = -B, z = -LiEMass, reaching 40 beyond the width on each side.
    ''' When insertPartManual equals True, LiEMass is first replaced by the record's e and stays so.
    ''' </summary>
    Public Function Li_79_37(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim vectors(15) As TypeDefs.Vector
        Dim DimTYPE79_37 = DimDataDb.LiDB_GetType79_37(strLiArtikel, LiBreiteEing)
        Dim Platte As Autodesk.AutoCAD.DatabaseServices.Solid3d

        If insertPartManual = True Then LiEMass = DimTYPE79_37.e

        'Platte zuschneiden
        With vectors(0)
            .x = -DimTYPE79_37.B
            .y = -LiBreiteEing / 2 - 40
            .z = -LiEMass
        End With

        vectors(1) = vectors(0)
        With vectors(1)
            .x = vectors(1).x + DimTYPE79_37.a
        End With
        vectors(2) = vectors(1)
        With vectors(2)
            .z = vectors(2).z - DimTYPE79_37.s
        End With
        vectors(3) = vectors(2)
        With vectors(3)
            .x = vectors(0).x + DimTYPE79_37.s
        End With
        vectors(4) = vectors(3)
        With vectors(4)
            .z = vectors(0).z - DimTYPE79_37.a
        End With
        vectors(5) = vectors(4)
        With vectors(5)
            .x = vectors(5).x - DimTYPE79_37.s
        End With
        vectors(6) = vectors(0)
        With vectors(6)
            .y = vectors(6).y + LiBreiteEing + 2 * 40
        End With

        ' vectors(6) differs from vectors(0) only in y, so the last argument is LiBreiteEing + 80.
        Platte = PlaSurProj(6, vectors, vectors(6).y - vectors(0).y)

        AddXdataToLISEGApart(Platte, strLiArtikel, -99999, LiBreiteEing, -99999)
        Li_79_37 = Platte
    End Function

End Module
