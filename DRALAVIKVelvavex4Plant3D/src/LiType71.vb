''' <summary>
''' Builds a traverse-shoe solid. For each of ANZ traverses it unites a mirrored pair of flat base
''' plates and a mirrored pair of inverted-U upper channels into one solid, then tags it with XData.
''' Li71 also writes the module field EdimTyp71 and the global HaengerN. Li71m depends on this: it
''' calls Li71 first and only then copies EdimTyp71 into the global mZoffset.
''' </summary>
Module LiType71 'Traversenschuhe

    ''' <summary>
    ''' Holds the e dimension of the article last built by Li71, so it is valid only after that
    ''' call.
    ''' </summary>
    Dim EdimTyp71 As Double

    Public Function Li71m(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        'mit Modelraumeinfügung wenn mZeroisTuio = true und Offset um e

        Li71m = Li71(strLiArtikel)
        mZoffset = EdimTyp71

    End Function


    Public Function Li71(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim Punkt As TypeDefs.Vector 'für Löcher 
        Dim Eck(0 To 4) As TypeDefs.Vector
        Dim Ecko(0 To 8) As TypeDefs.Vector
        Dim ShoeSolid As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim i, j, n As Integer
        Dim OnePiece As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim Type71Dims As TypeStructs.TYPE71

        ShoeSolid = Nothing
        OnePiece = Nothing


        Type71Dims = GlobalDbVar.DimDataDb.LiDB_GetType71(strLiArtikel)
        EdimTyp71 = Type71Dims.e
        HaengerN = Type71Dims.n
        n = Type71Dims.ANZ

        ' UT
        Eck(0).x = -Type71Dims.b1 / 2
        Eck(0).y = 0
        Eck(0).z = 0
        ' The base plate is a b1-wide by F-deep rectangle starting at y = 0, and Eck(4) lifts it
        ' by t to give the extrusion height.
        Eck(1) = Eck(0)
        Eck(1).x = Eck(1).x + Type71Dims.b1
        Eck(2) = Eck(1)
        Eck(2).y = Type71Dims.F
        Eck(3) = Eck(2)
        Eck(3).x = Eck(0).x
        Eck(4) = Eck(0)
        Eck(4).z = Type71Dims.t

        ' OT Art. 159112000 
        Ecko(0).x = -Type71Dims.U / 2 'Hälfte Schuhbreite
        Ecko(0).y = 0
        Ecko(0).z = 0
        ' The upper outline is an inverted U of width U and wall thickness t. Its web spans y 0 to
        ' -t, and both legs reach y = -(a1 - a)/2 + 10, so a1 = 200 and a = 100 give -40. Ecko(8)
        ' sets the length L1.
        Ecko(1) = Ecko(0)
        Ecko(1).x = Ecko(1).x + Type71Dims.U
        Ecko(2) = Ecko(1)
        Ecko(2).y = -(Type71Dims.a1 - Type71Dims.a) / 2 + 10
        Ecko(3) = Ecko(2)
        Ecko(3).x = Ecko(3).x - Type71Dims.t
        Ecko(4) = Ecko(3)
        Ecko(4).y = -Type71Dims.t
        Ecko(5) = Ecko(4)
        Ecko(5).x = Ecko(0).x + Type71Dims.t
        Ecko(6) = Ecko(5)
        Ecko(6).y = Ecko(3).y
        Ecko(7) = Ecko(6)
        Ecko(7).x = Ecko(0).x
        Ecko(8) = Ecko(0)
        Ecko(8).z = Type71Dims.L1


        ' If ANZ is 0 or less, neither loop runs and ShoeSolid stays Nothing.
        For i = 0 To n - 1 'Anzahl Traversen
            For j = 0 To 1
                'UT
                Punkt.x = 0
                Punkt.y = -Type71Dims.a1 / 2
                Punkt.z = 0
                OnePiece = Draw3Dobjects.PlaSurProj(4, Eck, Eck(4).z - Eck(0).z)
                ' For j = 0 the piece stays as drawn; for j = 1 it is turned 180 degrees and the
                ' (1 - 2j) factor flips its y offset, so the pair faces each other at y = -a1/2
                ' and y = +a1/2.
                TransformObjFuncs.RotateObjectAboutZ(OnePiece, j * 180 * Piover180) 'AUSGERICHTET in Hausebene
                TransformObjFuncs.MoveObject(OnePiece, Punkt.x, (1 - j * 2) * Punkt.y, Punkt.z)  'LIEGEND

                ' The first piece becomes the accumulating solid; each later piece is united into
                ' it and then disposed.
                If ShoeSolid Is Nothing Then
                    ShoeSolid = OnePiece
                Else
                    ShoeSolid.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, OnePiece)
                    OnePiece.Dispose()
                End If

                'OT
                Punkt.x = (-0.5 * Type71Dims.ANZ + 0.5 + i) * Type71Dims.n
                ' The Punkt.x set just above centres the channels at spacing n around x = 0: ANZ =
                ' 2 with n = 300 gives x = -150 and +150, and ANZ = 1 gives 0. Setting z = t sits
                ' them on the base plates.
                Punkt.y = -Type71Dims.a / 2
                Punkt.z = Type71Dims.t
                OnePiece = Draw3Dobjects.PlaSurProj(8, Ecko, Ecko(8).z - Ecko(0).z)
                TransformObjFuncs.RotateObjectAboutZ(OnePiece, j * 180 * Piover180) 'AUSGERICHTET in Hausebene
                TransformObjFuncs.MoveObject(OnePiece, Punkt.x, (1 - j * 2) * Punkt.y, Punkt.z) 'LIEGEND

                ShoeSolid.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, OnePiece)
                OnePiece.Dispose()

            Next

        Next


        ' XData für "DRALAVIK"-Teile hinzufügen 
        xDataFuncs.AddXdataToLISEGApart(ShoeSolid, strLiArtikel)

        Li71 = ShoeSolid

    End Function

End Module
