''' <summary>
''' Builds part item 19 in two variants, chosen by whether the article's table name ends in "_G".
''' Both start from Körper, which extrudes the same symmetric ten-point profile as item 18 at a
''' given Z offset, adds a base block and a two-step cylinder up to offsetZ + längeRohr.
''' Li19_Konstantstütze adds two mirrored C-sections and a top disc at LiEMass.
''' Li19_Konstantgelenkstütze adds a plate, a flipped Lasche solid and the Auge solid moved up by
''' LiEMass. In each variant, längeRohr is computed so the cylinder ends exactly where the top part
''' starts.
''' </summary>
Module LiType19
    Public Function Li19(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim strTableName As String = DimDataDb.TableName(strLiArtikel)
        ' A table name ending in "_G" selects Li19_Konstantgelenkstütze; any other name selects
        ' Li19_Konstantstütze.
        If Microsoft.VisualBasic.Right(strTableName, 2) = "_G" Then
            Li19 = Li19_Konstantgelenkstütze(strLiArtikel)
        Else
            Li19 = Li19_Konstantstütze(strLiArtikel)
        End If
    End Function

    '####################################################################################################
    ' Evaluation of structure of partitem 19
    ' Insert partitem 19
    Public Function Li19_Konstantstütze(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim lngX As Integer
        Dim ptKörper(10) As TypeDefs.Vector
        Dim solKörper, solKörperLa As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim typ19Dims As TypeStructs.TYPE19 = DimDataDb.LiDB_GetType19(strLiArtikel)

        ' Körper gets offsetZ = U + h and längeRohr = LiEMass − U − h − t3, so its cylinder ends
        ' at LiEMass − t3, where the top disc below begins. Example: U=40, h=30, t3=10,
        ' LiEMass=500 give offsetZ 70, a cylinder top at 490 and a disc from 490 to 500.
        solKörper = Körper(typ19Dims, typ19Dims.U + typ19Dims.h, LiEMass - typ19Dims.U - typ19Dims.h - typ19Dims.t3)

        ' The eight points trace a C-section in X and Z. It is an outer rectangle from X=U1/2−U2
        ' to U1/2 and Z=0 to U, minus an inner one ending at X=U1/2−t3 and spanning Z=t3 to U−t3.
        ' That leaves a web of thickness t3 at X=U1/2 and two flanges open toward the axis.
        ' Example: U1=200, U2=50, t3=8 give a section from X=50 to 100 with the web between 92 and
        ' 100.
        ptKörper(0).X = typ19Dims.U1 / 2 - typ19Dims.U2
        ptKörper(0).Y = -typ19Dims.X_KS / 2
        ptKörper(0).Z = 0
        ptKörper(1) = ptKörper(0)
        ptKörper(1).X = ptKörper(1).X + typ19Dims.U2
        ptKörper(2) = ptKörper(1)
        ptKörper(2).Z = ptKörper(2).Z + typ19Dims.U
        ptKörper(3) = ptKörper(2)
        ptKörper(3).X = ptKörper(3).X - typ19Dims.U2
        ptKörper(4) = ptKörper(3)
        ptKörper(4).Z = ptKörper(4).Z - typ19Dims.t3
        ptKörper(5) = ptKörper(4)
        ptKörper(5).X = ptKörper(5).X + typ19Dims.U2 - typ19Dims.t3
        ptKörper(6) = ptKörper(5)
        ptKörper(6).Z = ptKörper(6).Z - typ19Dims.U + 2 * typ19Dims.t3
        ptKörper(7) = ptKörper(6)
        ptKörper(7).X = ptKörper(0).X

        solKörperLa = CType(PlaSurProj(8, ptKörper, typ19Dims.X_KS), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        solKörper.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solKörperLa)
        solKörperLa.Dispose()

        ' Negating X on all eight points mirrors the section about X=0, so the pair faces each
        ' other with outer faces at X=±U1/2.
        For Each lngX In New Integer() {0, 1, 2, 3, 4, 5, 6, 7}
            ptKörper(lngX).X = -ptKörper(lngX).X
        Next
        solKörperLa = CType(PlaSurProj(8, ptKörper, typ19Dims.X_KS), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        solKörper.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solKörperLa)
        solKörperLa.Dispose()

        ' Rohr
        ptKörper(0).X = 0
        ptKörper(0).Y = 0
        ptKörper(0).Z = LiEMass
        ptKörper(1) = ptKörper(0)
        ptKörper(1).Z = LiEMass - typ19Dims.t3
        solKörperLa = CType(PlaZyl(ptKörper(0), ptKörper(1), typ19Dims.D3), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        solKörper.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solKörperLa)
        solKörperLa.Dispose()

        Li19_Konstantstütze = solKörper

    End Function


    ' Standardreferenz für LiArtikel selectieren
    Function Referenz(ByVal typNr As String)
        Dim a_Zr As String

        ' Only the fifth character is remapped: 3→1, 4→2, 8→6 and 7→5, while any other character
        ' stays. The result keeps the first four characters and the last one, e.g. "ABCD3X" gives
        ' "ABCD1X".
        a_Zr = Mid(typNr, 5, 1)

        Select Case a_Zr
            Case "3"
                a_Zr = "1"
            Case "4"
                a_Zr = "2"
            Case "8"
                a_Zr = "6"
            Case "7"
                a_Zr = "5"
        End Select
        Referenz = Microsoft.VisualBasic.Left(typNr, 4) & a_Zr & Microsoft.VisualBasic.Right(typNr, 1)

    End Function

    ' Konstantgelenkstütze einfügen
    Public Function Li19_Konstantgelenkstütze(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim ptKörper(10) As TypeDefs.Vector
        Dim solGLagerplatte, solSolKörperLa, solKörper As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim x As Double

        Dim typ19_GDims As TypeStructs.TYPE19_G = DimDataDb.LiDB_GetType19_G(strLiArtikel)
        ' The Körper dimensions come from a second TYPE19 lookup keyed by the Referenz field of
        ' the "_G" record, not by the article number itself.
        Dim Typ19Dims As TypeStructs.TYPE19 = DimDataDb.LiDB_GetType19(typ19_GDims.Referenz)

        '--- Rohr mit Flansch einfügen
        x = typ19_GDims.U + typ19_GDims.t + Typ19Dims.h
        solKörper = Körper(Typ19Dims, x, LiEMass - x - typ19_GDims.J - typ19_GDims.EF)

        ' Points 0 to 3 are the corners of a B by A rectangle at Z=U, centred on the Z axis.
        ptKörper(0).X = typ19_GDims.B / 2
        ptKörper(0).Y = typ19_GDims.A / 2
        ptKörper(0).Z = typ19_GDims.U
        ptKörper(1) = ptKörper(0)
        ptKörper(1).X = -ptKörper(1).X
        ptKörper(2) = ptKörper(1)
        ptKörper(2).Y = -ptKörper(2).Y
        ptKörper(3) = ptKörper(2)
        ptKörper(3).X = -ptKörper(3).X
        ptKörper(4) = ptKörper(3)
        ptKörper(4).Y = -ptKörper(4).Y

        solGLagerplatte = CType(PlaSurProj(4, ptKörper, typ19_GDims.t), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        solKörper.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solGLagerplatte)
        solGLagerplatte.Dispose()

        '--- Anschweisslasche um 90 Grad Drehen
        solSolKörperLa = Lasche(typ19_GDims.C, typ19_GDims.U, typ19_GDims.R, typ19_GDims.s, typ19_GDims.d1)
        Call RotateObjectAboutZ(solSolKörperLa, System.Math.PI / 2)
        Call RotateObjectAboutX(solSolKörperLa, System.Math.PI)
        solKörper.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solSolKörperLa)
        solSolKörperLa.Dispose()

        '--- AUge einfügen
        solSolKörperLa = Auge(typ19_GDims.GewG, typ19_GDims.V, typ19_GDims.R, typ19_GDims.SG, typ19_GDims.d3, typ19_GDims.J, typ19_GDims.EF, typ19_GDims.SW, typ19_GDims.dAS)
        Call MoveObject(solSolKörperLa, 0, 0, LiEMass)
        solKörper.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solSolKörperLa)
        solSolKörperLa.Dispose()

        Li19_Konstantgelenkstütze = solKörper
    End Function

    '   Körpereinfügen für ein Dralavik Teilestück Typ 19
    Function Körper(ByVal Typ19Dims As TypeStructs.TYPE19, _
                    ByVal offsetZ As Double, _
                    ByVal längeRohr As Double _
                    ) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim ptPlaSur(10) As TypeDefs.Vector
        Dim solKörper As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim solKörperLa As Autodesk.AutoCAD.DatabaseServices.Solid3d

        ' As in item 18, points k and 9−k mirror each other in Y. The top edge lies at offsetZ and
        ' the bottom edge at offsetZ−h.
        ptPlaSur(0).X = -Typ19Dims.B_G / 2
        ptPlaSur(0).Y = -Typ19Dims.l / 2
        ptPlaSur(0).Z = offsetZ
        ptPlaSur(2) = ptPlaSur(0)                                      '  0 0
        ptPlaSur(2).Y = -Typ19Dims.A / 2
        ptPlaSur(2).Z = ptPlaSur(0).Z - Typ19Dims.O
        ptPlaSur(1) = ptPlaSur(2)                                      '  0 1
        ptPlaSur(1).Y = ptPlaSur(2).Y + Typ19Dims.GRADE
        ptPlaSur(3) = ptPlaSur(2)                                      '  0 0
        ptPlaSur(3).Z = ptPlaSur(2).Z - Typ19Dims.k1
        ptPlaSur(4) = ptPlaSur(3)
        ptPlaSur(4).Y = -Typ19Dims.x / 2
        ptPlaSur(4).Z = ptPlaSur(0).Z - Typ19Dims.h
        ptPlaSur(5) = ptPlaSur(4)
        ptPlaSur(5).Y = ptPlaSur(4).Y + Typ19Dims.x
        ptPlaSur(6) = ptPlaSur(3)
        ptPlaSur(6).Y = ptPlaSur(3).Y + Typ19Dims.A
        ptPlaSur(7) = ptPlaSur(2)                                      '  0 1
        ptPlaSur(7).Y = ptPlaSur(2).Y + Typ19Dims.A
        ptPlaSur(8) = ptPlaSur(7)                                      '  0 0
        ptPlaSur(8).Y = ptPlaSur(7).Y - Typ19Dims.GRADE
        ptPlaSur(9) = ptPlaSur(0)
        ptPlaSur(9).Y = ptPlaSur(0).Y + Typ19Dims.l

        solKörper = CType(PlaSurProj(10, ptPlaSur, Typ19Dims.B_G), Autodesk.AutoCAD.DatabaseServices.Solid3d)                              ' durch walzen

        '   Boden Platte ausschneiden
        ptPlaSur(0).X = -Typ19Dims.B_G / 2
        ptPlaSur(0).Y = Typ19Dims.Z3 / 2
        ptPlaSur(0).Z = offsetZ
        ptPlaSur(1) = ptPlaSur(0)
        ptPlaSur(1).Z = ptPlaSur(1).Z + Typ19Dims.Pt
        ptPlaSur(2) = ptPlaSur(1)       '  0 0
        ptPlaSur(2).Y = ptPlaSur(2).Y - Typ19Dims.Z3
        ptPlaSur(3) = ptPlaSur(2)
        ptPlaSur(3).Z = ptPlaSur(3).Z - Typ19Dims.Pt

        solKörperLa = CType(PlaSurProj(4, ptPlaSur, Typ19Dims.B_G), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        solKörper.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solKörperLa)
        solKörperLa.Dispose()

        '   Rohr einfügen

        ptPlaSur(0).X = 0
        ptPlaSur(0).Y = 0
        ptPlaSur(0).Z = offsetZ + Typ19Dims.Pt
        ptPlaSur(1) = ptPlaSur(0)
        ptPlaSur(1).Z = ptPlaSur(1).Z + Typ19Dims.Pt1
        solKörperLa = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), Typ19Dims.D1), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        solKörper.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solKörperLa)
        solKörperLa.Dispose()

        ptPlaSur(0).X = 0
        ptPlaSur(0).Y = 0
        ptPlaSur(0).Z = offsetZ + Typ19Dims.Pt + Typ19Dims.Pt1
        ptPlaSur(1) = ptPlaSur(0)
        ptPlaSur(1).Z = offsetZ + längeRohr
        solKörperLa = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), Typ19Dims.D2), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        solKörper.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solKörperLa)
        solKörperLa.Dispose()
        Körper = solKörper
    End Function

    ' Auge einfügen  
    Public Function Auge(ByVal GewG As Double, _
                         ByVal V As Double, _
                         ByVal R As Double, _
                         ByVal SG As Double, _
                         ByVal d1 As Double, _
                         ByVal J As Double, _
                         ByVal EF As Double, _
                         ByVal SW As Double, _
                         ByVal dAS As Double) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim ptPlaSur(3) As TypeDefs.Vector
        Dim Tmpsolköper1, solIglidur, solSG, solköperVh As Autodesk.AutoCAD.DatabaseServices.Solid3d

        '--- Scheibe mit Lasche einfügen
        Tmpsolköper1 = Lasche(GewG, V, R, SG, d1)
        Call RotateObjectAboutZ(Tmpsolköper1, System.Math.PI / 2)

        '--- Iglidurbuchse einfügen
        ptPlaSur(0).X = 0
        ptPlaSur(0).Y = 0
        ptPlaSur(0).Z = -J - EF
        ptPlaSur(1) = ptPlaSur(0)
        ptPlaSur(1).Z = ptPlaSur(0).Z + EF

        solIglidur = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), dAS), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        Tmpsolköper1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solIglidur)
        solIglidur.Dispose()

        '--- Sechskantaushebung einfügen
        ptPlaSur(1).Z = ptPlaSur(0).Z + EF + (J - V)
        solSG = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), SW / (nmWurzel(3) / 2)), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        Tmpsolköper1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solSG)
        solSG.Dispose()

        '--- Schweissstift einfügen
        ptPlaSur(1).Z = -V
        solköperVh = CType(PlaZyl(ptPlaSur(0), ptPlaSur(1), GewG), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        Tmpsolköper1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solköperVh)
        solköperVh.Dispose()

        Auge = Tmpsolköper1

    End Function

End Module
