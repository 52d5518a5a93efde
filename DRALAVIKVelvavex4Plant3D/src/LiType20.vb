''' <summary>
''' Builds part item 20 in two forms, chosen by the fourth character of the article number, and
''' attaches xdata to the result. Li_20_2 builds a cross cylinder at the origin, a neck, a shaft, a
''' section of height h and, with lngIndex 1, a second neck and cross cylinder at Z=−LiEMass.
''' Li_20_9 builds only a shaft, the lower neck and the lower cross cylinder, and reads its
''' dimensions under the matching "2" article number. Both read the shared LiEMass, which Li_20_2
''' may overwrite first.
''' </summary>
Module LiType20
    Public Function Li20(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim solLiteil As Autodesk.AutoCAD.DatabaseServices.Solid3d

        ' A fourth character "2" builds Li_20_2, whose xdata call passes −99999 where the other
        ' branch passes LiEMass. Any other character builds Li_20_9.
        If Mid(strLiArtikel, 4, 1) = "2" Then
            solLiteil = Li_20_2(strLiArtikel)
            Call xDataFuncs.AddXdataToLISEGApart(solLiteil, strLiArtikel, -99999, -99999, -99999)
        Else
            solLiteil = Li_20_9(strLiArtikel)
            Call xDataFuncs.AddXdataToLISEGApart(solLiteil, strLiArtikel, LiEMass, -99999, -99999)
        End If

        Li20 = solLiteil
    End Function

    '####################################################################################################
    '   Körper für ein Dralavik Teilstück einfügen      (KAB)        ##################################
    ' Aussehen wie 9 nur mit Rohr.
    Public Function Li_20_2(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim lngIndex As Integer  '    = Typ Index 1 oder 2
        Dim solLiteil1, solLiteil2 As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim ptPlaSur(7) As TypeDefs.Vector
        Dim LIeMass2 As Double

        solLiteil1 = Nothing
        solLiteil2 = Nothing
        lngIndex = 1
        Dim typ202 As TypeStructs.TYPE202 = DimDataDb.LiDB_GetType202(strLiArtikel)
        ' When insertPartManual is set, the shared LiEMass is overwritten with the record's e, so
        ' this part and every later reader of LiEMass use that value.
        If insertPartManual Then

            LiEMass = typ202.e

        End If

        ' With lngIndex 1 the shaft length is LiEMass − h − 2F, leaving room for a neck of length
        ' F at each end plus the h section. Example: LiEMass=300, h=20, F=15 give 250. The shaft
        ' then runs from −15 to −265 and the h section to −285, which is −LiEMass+F, where the
        ' lower neck starts.
        If lngIndex = 1 Then     '  Ein Typ 20/2 kann als 2.Typ eingesetzt werden, dann  // lngIndex = 2
            LIeMass2 = LiEMass - typ202.h - 2 * typ202.F
        Else
            LIeMass2 = LiEMass - typ202.h - typ202.F
        End If

        ptPlaSur(0).X = 0
        ptPlaSur(0).Y = -typ202.SG / 2
        ptPlaSur(0).Z = 0
        ptPlaSur(1) = ptPlaSur(0)
        ptPlaSur(1).Y = ptPlaSur(0).Y + typ202.SG

        solLiteil1 = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), typ202.r * 2), Autodesk.AutoCAD.DatabaseServices.Solid3d)

        ptPlaSur(0).X = 0
        ptPlaSur(0).Y = 0
        ' The k neck starts at Z=−r, the bottom of the cross cylinder of size 2r at the origin,
        ' and ends at −F, where the shaft starts.
        ptPlaSur(0).Z = -typ202.r
        ptPlaSur(1) = ptPlaSur(0)
        ptPlaSur(1).Z = -typ202.F

        solLiteil2 = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), typ202.k), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        solLiteil1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solLiteil2)
        solLiteil2.Dispose()

        ' Ausdrehung par hinzuf.
        ptPlaSur(0).X = 0
        ptPlaSur(0).Y = 0
        ptPlaSur(0).Z = -typ202.F
        ptPlaSur(1) = ptPlaSur(0)
        ptPlaSur(1).Z = ptPlaSur(1).Z - LIeMass2

        solLiteil2 = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), typ202.r * 2), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        solLiteil1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solLiteil2)
        solLiteil2.Dispose()

        ' Amessung zylinder ausbohren
        ptPlaSur(0).X = 0
        ptPlaSur(0).Y = 0
        ptPlaSur(0).Z = -typ202.F - LIeMass2
        ptPlaSur(1) = ptPlaSur(0)
        ptPlaSur(1).Z = ptPlaSur(1).Z - typ202.h

        solLiteil2 = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), typ202.a), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        solLiteil1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solLiteil2)
        solLiteil2.Dispose()

        If lngIndex = 1 Then ' Ist der gleiche Teil wie 20_9

            ' Ausdrehung par hinzuf.
            ptPlaSur(0).X = 0
            ptPlaSur(0).Y = 0
            ptPlaSur(0).Z = -LiEMass + typ202.F
            ptPlaSur(1) = ptPlaSur(0)
            ptPlaSur(1).Z = ptPlaSur(0).Z - typ202.F + typ202.r

            solLiteil2 = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), typ202.k), Autodesk.AutoCAD.DatabaseServices.Solid3d)
            solLiteil1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solLiteil2)
            solLiteil2.Dispose()

            'Amessung zylinder ausbohren
            ptPlaSur(0).X = 0
            ptPlaSur(0).Y = -typ202.SG / 2
            ptPlaSur(0).Z = -LiEMass
            ptPlaSur(1) = ptPlaSur(0)
            ptPlaSur(1).Y = ptPlaSur(0).Y + typ202.SG

            solLiteil2 = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), typ202.r * 2), Autodesk.AutoCAD.DatabaseServices.Solid3d)
            solLiteil1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solLiteil2)
            solLiteil2.Dispose()
        End If

        Li_20_2 = solLiteil1

    End Function

    Public Function Li_20_9(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim solLiteil1, solLiteil2 As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim ptPlaSur(7) As TypeDefs.Vector
        Dim strTypNr As String

        solLiteil1 = Nothing
        solLiteil2 = Nothing
        ' The dimensions come from the article number with its fourth character replaced by "2",
        ' so "ABC9XY" is looked up as "ABC2XY".
        strTypNr = Microsoft.VisualBasic.Left(strLiArtikel, 3) & "2" & Microsoft.VisualBasic.Right(strLiArtikel, 2)
        Dim typ209 As TypeStructs.TYPE209 = DimDataDb.LiDB_GetType209(strTypNr)
        ' äussere Durchmesser SG 
        ptPlaSur(0).X = 0
        ptPlaSur(0).Y = 0
        ptPlaSur(0).Z = 0
        ptPlaSur(1) = ptPlaSur(0)
        ' The 2r shaft runs from Z=0 to −LiEMass+F. The k neck continues to −LiEMass+r, the top of
        ' the 2r cross cylinder centred at −LiEMass, so the three pieces meet without gaps.
        ptPlaSur(1).Z = -LiEMass + typ209.F

        solLiteil1 = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), typ209.r * 2), Autodesk.AutoCAD.DatabaseServices.Solid3d)

        ptPlaSur(0).X = 0
        ptPlaSur(0).Y = 0
        ptPlaSur(0).Z = -LiEMass + typ209.F
        ptPlaSur(1) = ptPlaSur(0)
        ptPlaSur(1).Z = ptPlaSur(0).Z - typ209.F + typ209.r

        solLiteil2 = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), typ209.k), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        solLiteil1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solLiteil2)
        solLiteil2.Dispose()

        ptPlaSur(0).X = 0
        ptPlaSur(0).Y = -typ209.SG / 2
        ptPlaSur(0).Z = -LiEMass
        ptPlaSur(1) = ptPlaSur(0)
        ptPlaSur(1).Y = ptPlaSur(0).Y + typ209.SG

        solLiteil2 = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), typ209.r * 2), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        solLiteil1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solLiteil2)
        solLiteil2.Dispose()
        Li_20_9 = solLiteil1

    End Function

End Module
