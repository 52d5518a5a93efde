''' <summary>
''' Builds threaded-bolt solids from the article's looked-up dimensions, with a square-section body
''' or a round one chosen by the Variante field. Both builders first settle the global LiEMass as
''' the body length. On manual insertion they overwrite it with LiBreiteEing, and if it is zero they
''' fall back to H. The changed value stays in place for later callers. Each result is tagged with
''' XData before it is returned.
''' </summary>
Module LiType70 'Gewindebolzen

    Public Function Li70(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim Type70Dims As TypeStructs.TYPE70

        Type70Dims = GlobalDbVar.DimDataDb.LiDB_GetType70(strLiArtikel)

        ' Variante 1 gives the square body and 2 the round one; for example, Variante 3 returns
        ' Nothing and draws nothing.
        Select Case Type70Dims.Variante

            Case 1
                '*** Art. 147010010 . 147089090 *****************
                Li70 = Li70_Eckig(strLiArtikel, Type70Dims)

            Case 2
                '*** Art. 147010110 . 147090110  *****************
                Li70 = Li70_Rund(strLiArtikel, Type70Dims)

            Case Else
                Li70 = Nothing
        End Select

    End Function

    Public Function Li70_Rund(ByVal strLiArtikel As String, ByRef Type70Dims As TypeStructs.TYPE70) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim Eck(0 To 2) As TypeDefs.Vector
        Dim ZylSolid As Autodesk.AutoCAD.DatabaseServices.Solid3d

        If insertPartManual = True Then
            LiEMass = LiBreiteEing
        End If

        If LiEMass = 0 Then
            ' Bolzenbreite
            LiEMass = Type70Dims.H
        End If


        Eck(0).x = 0
        Eck(0).y = 0
        Eck(0).z = 0
        Eck(1) = Eck(0)
        Eck(1).z = LiEMass
        ' The larger of D and DA sizes the cylinder, which runs from the origin up the z axis by
        ' LiEMass.
        ZylSolid = Draw3Dobjects.PlaZyl(Eck(0), Eck(1), Math.Max(Type70Dims.D, Type70Dims.DA))

        ' XData für "DRALAVIK"-Teile hinzufügen 
        xDataFuncs.AddXdataToLISEGApart(ZylSolid, strLiArtikel)

        Li70_Rund = ZylSolid

    End Function

    Public Function Li70_Eckig(ByVal strLiArtikel As String, ByRef Type70Dims As TypeStructs.TYPE70) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim Eck(0 To 4) As TypeDefs.Vector
        Dim BoltSolid As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim cx, cy As Double
        Dim Ausfuehrung As String

        If insertPartManual = True Then
            LiEMass = LiBreiteEing
        End If

        If LiEMass = 0 Then
            ' Bolzenbreite
            LiEMass = Type70Dims.H
        End If

        ' Mid is 1-based, so the fifth character of the article picks which pair of dimensions
        ' forms the rectangle; any other character leaves cx and cy at 0.
        Ausfuehrung = Mid(strLiArtikel, 5, 1)
        If Ausfuehrung = "1" Then
            cx = Type70Dims.A
            cy = Type70Dims.B
        ElseIf Ausfuehrung = "2" Then
            cx = Type70Dims.C
            cy = Type70Dims.B
        ElseIf Ausfuehrung = "3" Then
            cx = Type70Dims.A
            cy = Type70Dims.C
        End If

        ' The four corners (±cx/2, ±cy/2, 0) trace a rectangle centred on the origin; for example,
        ' cx = 40 and cy = 20 put the corners at x ±20 and y ±10.
        Eck(0).x = cx / 2
        Eck(0).y = cy / 2
        Eck(0).z = 0
        Eck(1) = Eck(0)
        Eck(1).x = -Eck(1).x
        Eck(2) = Eck(1)
        Eck(2).y = -Eck(2).y
        Eck(3) = Eck(2)
        Eck(3).x = -Eck(3).x

        'Open outline
        BoltSolid = Draw3Dobjects.PlaSurProj(4, Eck, LiEMass)

        ' XData für "DRALAVIK"-Teile hinzufügen 
        xDataFuncs.AddXdataToLISEGApart(BoltSolid, strLiArtikel)

        Li70_Eckig = BoltSolid

    End Function


End Module
