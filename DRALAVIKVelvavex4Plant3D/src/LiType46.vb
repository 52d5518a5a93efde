''' <summary>
''' Builds a clamp solid from two side plates, each carrying a lug and two flat plates, all united
''' into one Solid3d. Dimensions come from DimDataDb for the article and the shared width
''' LiBreiteEing. Manual insertion also sets the shared LiRohrDM and LiBreiteOrig. A loop over i = 0
''' and 1 builds one side per pass with PlaSurProj and unites every piece into the first.
''' </summary>
Module LiType46
    Public Function Li46(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d ' T9
        Dim x(15) As TypeDefs.vector
        Dim i As Integer
        Dim krmPlate1 As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim krmPlate2 As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim db As TypeStructs.TYPE46

        'Get the LiDaten
        db = DimDataDb.LiDB_GetType46(strLiArtikel, LiBreiteEing)
        If insertPartManual = True Then
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
            LiBreiteOrig = db.l
        End If

        ' a shrinks by the amount the chosen width is below the catalogue width. With LiBreiteOrig
        ' 200, LiBreiteEing 180 and a 150, a becomes 130.
        db.a = db.a - (LiBreiteOrig - LiBreiteEing)

        For i = 0 To 1
            x(0).x = -db.r
            ' The side plate lies at y = -LiBreiteEing/2 - s1/2 for i = 0 and at LiBreiteEing/2 -
            ' s1/2 for i = 1. Points 0 to 7 trace an outline in the XZ plane that is symmetric
            ' about x = 0, and x(8) is x(0) moved db.s along Y.
            x(0).y = -LiBreiteEing / 2 - db.s1 / 2 + i * LiBreiteEing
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
            ' The first piece becomes the result, and every later piece is united into it and then
            ' disposed.
            If krmPlate1 Is Nothing Then
                krmPlate1 = krmPlate2
            Else
                krmPlate1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, krmPlate2)
                krmPlate2.Dispose()
            End If

            ' The lug hangs under the side plate at the x of points 1 and 6 above. Its YZ outline
            ' narrows from width a at the top to B/2 centred on y = 0 at depth B. The depth passed
            ' is the signed x offset of x(6), so it follows posneg(i).
            x(0).x = -(db.n + 4) / 2 + i * (db.n + 4)
            x(0).y = -db.a / 2
            x(0).z = db.r - db.d + db.B / 2

            x(1) = x(0) : x(1).y = x(0).y + db.a
            x(2) = x(1) : x(2).z = x(2).z - db.B / 2
            x(3).x = x(0).x
            x(3).y = 0.25 * db.B
            x(3).z = x(0).z - db.B
            x(4) = x(3) : x(4).y = x(3).y - db.B / 2
            x(5) = x(2) : x(5).y = x(0).y
            x(6) = x(0) : x(6).x = x(6).x + db.s * posneg(i)

            krmPlate2 = PlaSurProj(6, x, x(6).x - x(0).x)
            krmPlate1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, krmPlate2) : krmPlate2.Dispose()

            ' This plate, with depth -SP, spans from x = c/2 to x = LiRohrDM/2, both scaled by
            ' posneg(i), across the pipe width. The next plate covers -c/2 to c/2 from y =
            ' LiRohrDM/2 out to PL/2, also scaled by posneg(i).
            x(0).x = db.c / 2 * posneg(i)
            x(0).y = -LiRohrDM / 2
            x(0).z = db.r - db.d + db.B / 2
            x(1) = x(0) : x(1).y = x(0).y + LiRohrDM
            x(2) = x(1) : x(2).x = LiRohrDM / 2 * posneg(i)
            x(3) = x(2) : x(3).y = x(0).y
            x(4) = x(0) : x(4).z = x(4).z - db.SP

            krmPlate2 = PlaSurProj(4, x, x(4).z - x(0).z)
            krmPlate1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, krmPlate2) : krmPlate2.Dispose()


            x(0).x = -db.c / 2
            x(0).y = LiRohrDM / 2 * posneg(i)
            x(0).z = db.r - db.d + db.B / 2
            x(1) = x(0) : x(1).y = db.PL / 2 * posneg(i)
            x(2) = x(1) : x(2).x = db.c / 2
            x(3) = x(2) : x(3).y = x(0).y
            x(4) = x(0) : x(4).z = x(4).z - db.SP

            krmPlate2 = PlaSurProj(4, x, x(4).z - x(0).z)
            krmPlate1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, krmPlate2) : krmPlate2.Dispose()

        Next i


        'xdata
        AddXdataToLISEGApart(krmPlate1, strLiArtikel, -99999, LiBreiteEing, -99999)

        Li46 = krmPlate1
    End Function
End Module
