''' <summary>
''' Builds a clamp solid much like Li46: two side plates with lugs, made in a two-pass loop and
''' united into one Solid3d, plus an optional cross cylinder on each side. Dimensions come from
''' DimDataDb for the article and the shared width LiBreiteEing. Manual insertion also sets
''' LiBreiteOrig and LiRohrDM, which the width correction below reads.
''' </summary>
Module LiType48
    Public Function Li48(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d ' U2
        Dim x(15) As TypeDefs.vector
        Dim k As Integer
        Dim krmPlate1 As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim krmPlate2 As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim ind As Integer
        Dim db As TypeStructs.TYPE48

        ind = -1


        'Get the LiDaten
        db = DimDataDb.LiDB_GetType48(strLiArtikel, LiBreiteEing)
        If insertPartManual = True Then
            LiBreiteOrig = db.l
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If


        ' Both a and c shrink by the gap between the catalogue width and the chosen width. With
        ' LiBreiteOrig 200, LiBreiteEing 180 and c 120, c becomes 100.
        db.a = db.a - (LiBreiteOrig - LiBreiteEing)
        db.c = db.c - (LiBreiteOrig - LiBreiteEing)

        'Loop through the config (twice)
        For k = 0 To 1
            x(0).x = -db.r
            ' k = 0 places the plate at y = -LiBreiteEing/2 - s1/2 and k = 1 at LiBreiteEing/2 -
            ' s1/2. The first plate becomes the result, and later pieces are united into it.
            x(0).y = -LiBreiteEing / 2 - db.s1 / 2 + k * LiBreiteEing
            x(0).z = db.r

            x(1).x = -(db.n + 4) / 2
            x(1).y = x(0).y
            x(1).z = db.r - db.d + db.B / 2

            x(2) = x(1)
            x(2).x = -db.F / 2

            x(3) = x(2)
            x(3).z = x(3).z - db.B / 2

            x(4) = x(3)
            x(4).x = x(4).x + db.F

            x(5) = x(2)
            x(5).x = x(4).x

            x(6) = x(1)
            x(6).x = x(6).x + (db.n + 4)

            x(7) = x(0)
            x(7).x = x(0).x + 2 * db.r

            x(8) = x(0)
            x(8).y = x(8).y + db.s

            'Generate the solid
            krmPlate2 = PlaSurProj(8, x, db.s)
            If krmPlate1 Is Nothing Then
                krmPlate1 = krmPlate2
            Else
                krmPlate1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, krmPlate2)
                krmPlate2.Dispose()
            End If

            x(0).x = -(db.n + 4) / 2 + k * (db.n + 4)
            x(0).y = -db.a / 2
            x(0).z = db.r - db.d + db.B / 2
            x(1) = x(0) : x(1).y = x(0).y + db.a
            x(2) = x(1) : x(2).z = x(2).z - db.B / 2
            x(3).x = x(0).x
            x(3).y = 0.25 * db.B
            x(3).z = x(0).z - db.B
            x(4) = x(3) : x(4).y = x(3).y - db.B / 2
            x(5) = x(2) : x(5).y = x(0).y
            x(6) = x(0) : x(6).x = x(6).x + db.s * posneg(k)

            ' The lug's x(6) is offset by db.s·posneg(k), but the depth passed here is db.s on
            ' both passes.
            krmPlate2 = PlaSurProj(6, x, db.s)
            krmPlate1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, krmPlate2) : krmPlate2.Dispose()

            ' A D4 of zero or less skips the cylinder. Otherwise it runs along X from -F/2 to F/2
            ' at y = ±c/2, so c = 100 from above puts it at ±50. It sits at r - d + 0.1·B, below
            ' the lug top at r - d + B/2.
            If db.D4 > 0 Then
                x(0).x = -db.F / 2
                x(0).y = -db.c / 2 + k * db.c
                x(0).z = db.r - db.d + 0.1 * db.B
                x(1) = x(0) : x(1).x = x(1).x + db.F
                krmPlate2 = PlaZyl(x(0), x(1), db.D4)
                krmPlate1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, krmPlate2) : krmPlate2.Dispose()
            End If

        Next k

        'xdata
        AddXdataToLISEGApart(krmPlate1, strLiArtikel, -99999, LiBreiteEing, -99999)

        Li48 = krmPlate1
    End Function
End Module
