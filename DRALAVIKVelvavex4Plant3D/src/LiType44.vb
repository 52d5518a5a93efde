''' <summary>
''' Builds the 3D solid for a type 44 clamp, choosing between two constructions by the fifth
''' character of the article string. Each builder loads its own dimension record, creates a first
''' solid and unites every further part into it with BoolUnite, disposing each added part right
''' after its union. Li44 then attaches the article Xdata to whichever solid came back, so neither
''' builder does this itself. When insertPartManual is set, both builders overwrite the shared
''' globals LiRohrDM and LiDreh90 before using them, and Li_44_standard also overwrites LiEMass.
''' </summary>
Module LiType44

    Function Li44(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        ' Mid is 1-based, so this tests the fifth character; a string shorter than five characters
        ' yields an empty string and falls to the standard branch.
        If Mid(strLiArtikel, 5, 1) = "5" Then
            Li44 = Li_44_5(strLiArtikel)
        Else
            Li44 = Li_44_standard(strLiArtikel)
        End If

        'Write Xdata to Solid3d
        '----------------------
        AddXdataToLISEGApart(Li44, strLiArtikel, -99999, -99999, -99999)
    End Function

    ''' <summary>
    ''' Unites, in order: two arc-topped pieces, four cylinders along X of diameter DB4, four
    ''' n2-wide boxes, a base box, two side plates from one profile, a U-shaped shell of thickness t
    ''' under the pipe, and a bent band extruded by C4. The first piece becomes the solid that
    ''' receives all later unions.
    ''' </summary>
    Function Li_44_5(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        ' "Clamp  to bottom flange"

        Dim ecken(15) As TypeDefs.Vector, polygon() As Autodesk.AutoCAD.DatabaseServices.Entity, cnt As Integer
        Dim gamma_h, rr, B As Double
        Dim halbRohrKoerper1 As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim quaderZylinder As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim halbRohrKoerper As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing

        halbRohrKoerper1 = Nothing

        Dim beta, alpha, alpha_rad, epsilon, delta, Clamph As Double
        Dim halbRohrKoerper2 As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim myLI As TypeStructs.TYPE44_5
        'Class of dimension data for Li_44 (572 Dralavik)

        myLI = GlobalDbVar.DimDataDb.LiDB_GetType44_5(strLiArtikel)

        ' soll die Li-Größe über die Dimension durchprogrammiert werden?
        '-----------------------------------
        If (insertPartManual = True) Then
            LiDreh90 = 0
            LiRohrDM = GlobalDbVar.DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If

        ReDim polygon(3)

        '********************************************************

        ' LiMitte bei Li-type 44 Schnitt durch Flanschplattenmitte ( sprich bei k1 - U1)
        B = myLI.C4


        'Create the half Body with Neck Outside

        For cnt = 0 To 1
            ' rr is the radius of the circle through a chord of width a1 with rise h = b1 - D1,
            ' computed as ((a1/2)^2 + h^2)/(2h); e.g. a1 = 40, b1 = 30, D1 = 20 gives h = 10, rr =
            ' 25 and alpha_rad = asin(0.8) ≈ 0.927. b1 equal to D1 divides by zero. rr is
            ' recomputed on each pass because it is reused below as the extrusion thickness.
            rr = (Math.nmQuadrat(myLI.a1 / 2) + Math.nmQuadrat(myLI.b1 - myLI.D1)) / (2 * (myLI.b1 - myLI.D1))
            alpha_rad = System.Math.Asin(myLI.a1 / (2 * rr))
            gamma_h = (System.Math.PI / 2) - alpha_rad
            Clamph = 2 * alpha_rad

            ecken(0).x = 0
            ecken(0).y = 0
            ' With the centre rr below the crown at -k1 + b1, the arc ends fall at y = ±a1/2, z =
            ' -k1 + D1 (in the example -k1 + 5 + 25·0.6). The three straight sides start and end
            ' at these points.
            ecken(0).z = -myLI.k1 + myLI.b1 - rr
            polygon(0) = Draw2dFuncs.CreateArc(ecken(0), rr, System.Math.PI / 2 - alpha_rad, System.Math.PI / 2 + alpha_rad, "X")

            ecken(1).x = 0
            ecken(1).y = 0.5 * myLI.a1
            ecken(1).z = -myLI.k1 + myLI.D1
            ecken(2) = ecken(1)
            ecken(2).z = -myLI.k1
            polygon(1) = Draw2dFuncs.CreateLine(ecken(1), ecken(2), "X")

            ecken(1) = ecken(2)
            ecken(2).y = ecken(2).y - myLI.a1
            polygon(2) = Draw2dFuncs.CreateLine(ecken(1), ecken(2), "X")

            ecken(1) = ecken(2)
            ecken(2).z = ecken(2).z + myLI.D1
            polygon(3) = Draw2dFuncs.CreateLine(ecken(1), ecken(2), "X")

            ecken(1) = ecken(2)

            ecken(1).x = myLI.s
            ' Both the extrusion thickness s and the x shift of n2/2 are scaled by
            ' Utils.posneg(cnt), so each pass places its piece by the value posneg returns for
            ' that counter.
            rr = Utils.posneg(cnt) * myLI.s

            halbRohrKoerper = Draw3Dobjects.PlaSurProjFromFaceDef(polygon, rr, "YZ")
            TransformObjFuncs.MoveObject(halbRohrKoerper, Utils.posneg(cnt) * 0.5 * myLI.n2, 0, 0)
            ' The first piece becomes the accumulating solid instead of being united, which
            ' guarantees that quaderZylinder is set for every later union; it must not be
            ' disposed.
            If quaderZylinder Is Nothing Then
                quaderZylinder = halbRohrKoerper
            Else
                quaderZylinder.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, halbRohrKoerper)
                halbRohrKoerper.Dispose()
            End If
        Next

        ' The cylinder axis runs along X, from -(n2/2 + s + 1.5·DB4) to the mirrored value, so it
        ' reaches past both pieces. Each cylinder is built on y = 0, z = 0 and then moved into
        ' place.
        ecken(0).x = -0.5 * myLI.n2 - myLI.s - 1.5 * myLI.DB4
        ecken(0).y = 0
        ecken(0).z = 0
        ecken(1) = ecken(0)
        ecken(1).x = -ecken(1).x

        ecken(2).x = 0
        ' First pair sits Q1 in from the edges of the a1-wide profile, at y = ±(a1/2 - Q1), at
        ' height -k1 + U1.
        rr = 0.5 * myLI.a1 - myLI.Q1
        ecken(2).z = -myLI.k1 + myLI.U1

        For cnt = 0 To 1
            ecken(2).y = Utils.posneg(cnt) * rr
            halbRohrKoerper = Draw3Dobjects.PlaZyl(ecken(0), ecken(1), myLI.DB4)
            TransformObjFuncs.MoveObject(halbRohrKoerper, ecken(2).x, ecken(2).y, ecken(2).z)
            quaderZylinder.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, halbRohrKoerper)
            halbRohrKoerper.Dispose()
        Next

        ecken(2).x = 0
        ' Second pair uses the same axis and height, at y = ±C1/2.
        rr = 0.5 * myLI.C1
        ecken(2).z = -myLI.k1 + myLI.U1

        For cnt = 0 To 1
            ecken(2).y = Utils.posneg(cnt) * rr
            halbRohrKoerper = Draw3Dobjects.PlaZyl(ecken(0), ecken(1), myLI.DB4)
            TransformObjFuncs.MoveObject(halbRohrKoerper, ecken(2).x, ecken(2).y, ecken(2).z)
            quaderZylinder.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, halbRohrKoerper)
            halbRohrKoerper.Dispose()
        Next

        '**************************************************************

        ecken(0).x = -0.5 * myLI.n2
        ecken(0).y = -0.5 * myLI.s2
        ecken(0).z = -0.5 * myLI.b3
        ecken(1) = ecken(0)
        ecken(1).x = ecken(1).x + myLI.n2
        ecken(2) = ecken(1)
        ecken(2).y = ecken(2).y + myLI.s2
        ecken(3) = ecken(2)
        ecken(3).x = ecken(3).x - myLI.n2

        ecken(4) = ecken(0)
        ecken(4).z = ecken(4).z + myLI.b3

        ecken(15).x = 0
        ' Outer pair of boxes centred at y = ±(G1 + s2)/2, so their inner faces lie at ±G1/2.
        rr = 0.5 * (myLI.G1 + myLI.s2)
        ecken(15).z = -myLI.k1 + myLI.U1


        ' Create the top Body - Plate
        For cnt = 0 To 1
            ecken(15).y = Utils.posneg(cnt) * rr

            halbRohrKoerper = Draw3Dobjects.PlaSurProj(4, ecken, ecken(4).z - ecken(0).z)

            TransformObjFuncs.MoveObject(halbRohrKoerper, ecken(15).x, ecken(15).y, ecken(15).z)
            quaderZylinder.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, halbRohrKoerper)
            halbRohrKoerper.Dispose()
        Next

        ecken(15).x = 0
        ' Inner pair centred at y = ±((G1 - s2)/2 - f1), which puts their outer faces at ±(G1/2 -
        ' f1), f1 inside the gap between the outer pair.
        rr = 0.5 * (myLI.G1 - myLI.s2) - myLI.f1
        ecken(15).z = -myLI.k1 + myLI.U1

        For cnt = 0 To 1
            ecken(15).y = Utils.posneg(cnt) * rr

            halbRohrKoerper = Draw3Dobjects.PlaSurProj(4, ecken, ecken(4).z - ecken(0).z)

            TransformObjFuncs.MoveObject(halbRohrKoerper, ecken(15).x, ecken(15).y, ecken(15).z)
            quaderZylinder.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, halbRohrKoerper)
            halbRohrKoerper.Dispose()
        Next

        '**************************************************************
        'Create mounting Plate-ground 
        ecken(0).x = -0.5 * myLI.n2
        ' Same box construction with thickness s1 and height B2; this box is left centred on the
        ' origin.
        ecken(0).y = -0.5 * myLI.s1
        ecken(0).z = -0.5 * myLI.B2
        ecken(1) = ecken(0)
        ecken(1).x = ecken(1).x + myLI.n2
        ecken(2) = ecken(1)
        ecken(2).y = ecken(2).y + myLI.s1
        ecken(3) = ecken(2)
        ecken(3).x = ecken(3).x - myLI.n2

        ecken(4) = ecken(0)
        ecken(4).z = ecken(4).z + myLI.B2


        halbRohrKoerper = Draw3Dobjects.PlaSurProj(4, ecken, ecken(4).z - ecken(0).z)

        quaderZylinder.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, halbRohrKoerper)
        halbRohrKoerper.Dispose()

        '*** Create Rohrelement **************************
        ReDim polygon(5)

        ' Outline in the plane y = -LiRohrDM/2 - t. It has width B4 at its base z0 = -k1 + U1 - e4
        ' + f4, steps to width C4 at z0 + e4 - D4, and rises D4 to z0 + e4. It is extruded by t.
        ecken(0).x = -0.5 * myLI.B4
        ecken(0).y = -0.5 * LiRohrDM - myLI.t
        ecken(0).z = -myLI.k1 + myLI.U1 - myLI.e4 + myLI.f4

        ecken(1) = ecken(0)
        ecken(1).x = -0.5 * myLI.C4
        ecken(1).z = ecken(1).z + myLI.e4 - myLI.D4
        polygon(0) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ecken(0) = ecken(1)
        ecken(1).z = ecken(1).z + myLI.D4
        polygon(1) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ecken(0) = ecken(1)
        ecken(1).x = ecken(1).x + myLI.C4
        polygon(2) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ecken(0) = ecken(1)
        ecken(1).z = ecken(1).z - myLI.D4
        polygon(3) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ecken(0) = ecken(1)
        ecken(1).x = 0.5 * myLI.B4
        ecken(1).z = ecken(1).z + myLI.D4 - myLI.e4
        polygon(4) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ecken(0) = ecken(1)
        ecken(1).x = -0.5 * myLI.B4
        polygon(5) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ecken(1) = ecken(0)
        ecken(1).y = ecken(1).y + myLI.t
        rr = myLI.t


        halbRohrKoerper1 = Draw3Dobjects.PlaSurProjFromFaceDef(polygon, rr, "YZ")
        ' The copy turned PI about Z lands on the opposite side of the pipe; both are united and
        ' then disposed.
        halbRohrKoerper2 = DirectCast(halbRohrKoerper1.Clone(), Autodesk.AutoCAD.DatabaseServices.Solid3d)
        TransformObjFuncs.RotateObjectAboutZ(halbRohrKoerper2, System.Math.PI)

        quaderZylinder.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, halbRohrKoerper1)
        quaderZylinder.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, halbRohrKoerper2)

        halbRohrKoerper1.Dispose()
        halbRohrKoerper2.Dispose()

        ReDim polygon(7)

        ' Pipe centre for the shell profile, at z = -e in the plane x = -B4/2.
        ecken(10).x = -myLI.B4 / 2
        ecken(10).y = 0.0
        ecken(10).z = -myLI.e
        ecken(11) = ecken(10)
        ecken(11).x = myLI.B4 / 2

        ecken(0).x = ecken(10).x
        ecken(0).y = -0.5 * (LiRohrDM) - myLI.t
        ecken(0).z = myLI.f4 - myLI.e4
        ' The leg bottoms use the same base height z0 as the side plates.
        ecken(0).z = -myLI.k1 + myLI.U1 - myLI.e4 + myLI.f4
        ecken(1) = ecken(0)
        ecken(1).y = ecken(1).y + myLI.t
        polygon(0) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ecken(0) = ecken(1)
        ecken(1).z = ecken(10).z
        polygon(1) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ' Angles run from +Y toward +Z, so PI to 2PI is the lower half circle, from (y = -R, z =
        ' -e) to (y = +R, z = -e). The next segment mirrors y to start from the arc's far end.
        polygon(2) = Draw2dFuncs.CreateArc(ecken(10), 0.5 * LiRohrDM, System.Math.PI, 2 * System.Math.PI, "X")

        ecken(0) = ecken(1)
        ecken(0).y = -ecken(0).y
        ecken(1) = ecken(0)

        ecken(1).z = -myLI.k1 + myLI.U1 - myLI.e4 + myLI.f4
        polygon(3) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ecken(0) = ecken(1)
        ecken(1).y = ecken(1).y + myLI.t
        polygon(4) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ecken(0) = ecken(1)
        ecken(1).z = ecken(10).z
        polygon(5) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ' The outer arc of radius R + t ends at y = ±(R + t), z = -e, joining the outer legs. This
        ' closes a U of wall thickness t that is extruded by B4.
        polygon(6) = Draw2dFuncs.CreateArc(ecken(10), 0.5 * LiRohrDM + myLI.t, System.Math.PI, 2 * System.Math.PI, "X")

        ecken(0) = ecken(1)
        ecken(0).y = -ecken(0).y
        ecken(1) = ecken(0)
        ecken(1).z = -myLI.k1 + myLI.U1 - myLI.e4 + myLI.f4
        polygon(7) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        halbRohrKoerper = Draw3Dobjects.PlaSurProjFromFaceDef(polygon, myLI.B4, "YZ")
        quaderZylinder.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, halbRohrKoerper)
        halbRohrKoerper.Dispose()

        '*** Create Gewindestange ************************
        ReDim polygon(11)
        ' alpha and beta are the vertical and horizontal runs of the inner slanted leg, from
        ' (±f5/2, -C5 + s3) to (±A5/2, D5 - E5). epsilon is that leg's angle from vertical, and
        ' delta = s3·sin(epsilon) shifts the outer corners so the outer slanted edges run
        ' alongside the inner ones; e.g. alpha = beta gives epsilon = PI/4 and delta ≈ 0.707·s3.
        alpha = myLI.C5 + myLI.D5 - myLI.E5 - myLI.s3
        beta = (myLI.A5 - myLI.f5) / 2
        epsilon = System.Math.Atan2(beta, alpha)
        delta = myLI.s3 * System.Math.Sin(epsilon)

        ' The twelve segments trace the outer contour from (-A5/2 - s3, D5) down, across the
        ' bottom at z = -C5 and up. They then trace the inner contour back at offset s3, closing
        ' at the start, and the result is extruded by B = C4 from x = -C4/2.
        ecken(0).x = -0.5 * B
        ecken(0).y = -0.5 * myLI.A5 - myLI.s3
        ecken(0).z = myLI.D5
        ecken(1).x = ecken(0).x
        ecken(1).y = ecken(0).y
        ecken(1).z = ecken(0).z - myLI.E5 - delta
        polygon(0) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ecken(0) = ecken(1)
        ecken(1).y = -0.5 * myLI.f5 - delta
        ecken(1).z = -myLI.C5
        polygon(1) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")


        ecken(0) = ecken(1)
        ecken(1).y = 0.5 * myLI.f5 + delta
        polygon(2) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ecken(0) = ecken(1)
        ecken(1).y = 0.5 * myLI.A5 + myLI.s3
        ecken(1).z = myLI.D5 - myLI.E5 - delta
        polygon(3) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ecken(0) = ecken(1)
        ecken(1).z = myLI.D5
        polygon(4) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ecken(0) = ecken(1)
        ecken(1).y = ecken(1).y - myLI.s3
        polygon(5) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ecken(0) = ecken(1)
        ecken(1).z = ecken(1).z - myLI.E5
        polygon(6) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ecken(0) = ecken(1)
        ecken(1).y = 0.5 * myLI.f5
        ecken(1).z = -myLI.C5 + myLI.s3
        polygon(7) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ecken(0) = ecken(1)
        ecken(1).y = -0.5 * myLI.f5
        polygon(8) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ecken(0) = ecken(1)
        ecken(1).y = -0.5 * myLI.A5
        ecken(1).z = myLI.D5 - myLI.E5
        polygon(9) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ecken(0) = ecken(1)
        ecken(1).z = myLI.D5
        polygon(10) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        ecken(0) = ecken(1)
        ecken(1).y = ecken(1).y - myLI.s3
        polygon(11) = Draw2dFuncs.CreateLine(ecken(0), ecken(1), "X")

        halbRohrKoerper = Draw3Dobjects.PlaSurProjFromFaceDef(polygon, B, "YZ")
        quaderZylinder.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, halbRohrKoerper)

        halbRohrKoerper.Dispose()
        Li_44_5 = quaderZylinder
    End Function


    ''' <summary>
    ''' Builds the standard variant from several parts: a cylinder of diameter BE - 2t and thickness
    ''' s at the origin, a box below it, and a BE-wide plate whose profile wraps the top of the pipe
    ''' with tangent segments. Two side parts chosen by GT and a final PlaEckbo solid complete it.
    ''' </summary>
    Function Li_44_standard(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim ecken(15) As TypeDefs.Vector, cnt As Integer
        Dim beta, alpha, epsilon As Double
        Dim halbRohrKoerper As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim RL As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim rr As Double
        Dim myLI As TypeStructs.Type44

        myLI = GlobalDbVar.DimDataDb.LiDB_GetType44(strLiArtikel)

        If insertPartManual = True Then
            ' Manual insertion takes LiEMass and the pipe diameter from the record (e, DA), which
            ' makes the correction below zero.
            LiEMass = myLI.e
            LiDreh90 = 0
            LiRohrDM = myLI.DA
        End If

        ' When the pipe LiRohrDM differs from the record diameter DA, a and c each grow by half
        ' the difference; e.g. LiRohrDM = 114.3 with DA = 108 adds 3.15 to each.
        myLI.a = myLI.a + (LiRohrDM - myLI.DA) / 2
        myLI.c = myLI.c + (LiRohrDM - myLI.DA) / 2

        ecken(0).x = 0#
        ecken(0).y = -0.5 * myLI.s
        ecken(0).z = 0#
        ecken(1) = ecken(0)
        ecken(1).y = ecken(1).y + myLI.s

        halbRohrKoerper = Draw3Dobjects.PlaZyl(ecken(0), ecken(1), myLI.BE - 2 * myLI.t)
        ecken(0).x = -(myLI.BE - 2 * myLI.t) / 2
        ecken(1) = ecken(0)
        ecken(1).x = ecken(1).x + (myLI.BE - 2 * myLI.t)

        ecken(2) = ecken(1)
        ecken(2).y = ecken(2).y + myLI.s
        ecken(3) = ecken(2)
        ecken(3).x = ecken(0).x
        ecken(4) = ecken(0)
        ' The box has the same width and thickness as the cylinder and is extruded by -LiEMass + c
        ' + B from z = 0. This reaches the plate's top edge at z = -LiEMass + c + B.
        ecken(4).z = ecken(0).z - LiEMass + myLI.c + myLI.B
        RL = Draw3Dobjects.PlaSurProj(4, ecken, -LiEMass + myLI.c + myLI.B)
        halbRohrKoerper.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, RL)
        RL.Dispose()

        ecken(0).x = -myLI.BE / 2
        ecken(0).y = -myLI.h / 2
        ecken(0).z = -LiEMass + myLI.c + myLI.B

        ecken(1).x = ecken(0).x
        ecken(1).y = -myLI.a / 2
        ecken(1).z = -LiEMass + myLI.c + myLI.d

        ecken(2) = ecken(1)
        ecken(2).z = ecken(1).z - myLI.d

        ecken(14).x = 0.0
        ecken(14).y = 0.0
        ecken(14).z = -LiEMass

        ' alpha is the half-angle at which the pipe circle reaches height c above its centre; c
        ' must not exceed LiRohrDM/2, otherwise Acos returns NaN. Splitting it into steps beta =
        ' alpha/4 and pushing the vertices out to rr = R/cos(beta) makes every segment from
        ' ecken(3) to ecken(8) tangent to the pipe circle, so the profile never cuts into the
        ' pipe. E.g. R = 50, c = 25 gives alpha = 60°, beta = 15°, rr ≈ 51.76, and points at 150°,
        ' 135°, 105°, 75°, 45° and 30°.
        alpha = System.Math.Acos(myLI.c / (LiRohrDM / 2))
        beta = alpha / 4
        rr = LiRohrDM / 2 / System.Math.Cos(beta)
        epsilon = System.Math.PI / 2 + alpha

        ecken(3).x = ecken(0).x
        ' At angle epsilon the point lies on the circle at y = -R·sin(alpha), z = -LiEMass + c,
        ' level with ecken(2).
        ecken(3).y = ecken(14).y + (LiRohrDM / 2) * System.Math.Cos(epsilon)
        ecken(3).z = ecken(14).z + (LiRohrDM / 2) * System.Math.Sin(epsilon)

        ecken(4).x = ecken(0).x
        ecken(4).y = ecken(14).y + rr * System.Math.Cos(epsilon - beta)
        ecken(4).z = ecken(14).z + rr * System.Math.Sin(epsilon - beta)

        ecken(5).x = ecken(0).x
        ecken(5).y = ecken(14).y + rr * System.Math.Cos(epsilon - 3 * beta)
        ecken(5).z = ecken(14).z + rr * System.Math.Sin(epsilon - 3 * beta)

        ecken(6).x = ecken(0).x
        ecken(6).y = ecken(14).y + rr * System.Math.Cos(epsilon - 5 * beta)
        ecken(6).z = ecken(14).z + rr * System.Math.Sin(epsilon - 5 * beta)

        ecken(7).x = ecken(0).x
        ecken(7).y = ecken(14).y + rr * System.Math.Cos(epsilon - 7 * beta)
        ecken(7).z = ecken(14).z + rr * System.Math.Sin(epsilon - 7 * beta)

        ecken(8).x = ecken(0).x
        ' This is the mirror of ecken(3), at y = +R·sin(alpha) and the same height.
        ecken(8).y = ecken(14).y + (LiRohrDM / 2) * System.Math.Cos(System.Math.PI / 2 - alpha)
        ecken(8).z = ecken(14).z + (LiRohrDM / 2) * System.Math.Sin(System.Math.PI / 2 - alpha)

        ' ecken(9) to ecken(11) mirror ecken(2), ecken(1) and ecken(0) across y = 0 by adding a or
        ' h, which closes the profile back toward ecken(0).
        ecken(9) = ecken(2)
        ecken(9).y = ecken(2).y + myLI.a
        ecken(10) = ecken(1)
        ecken(10).y = ecken(1).y + myLI.a

        ecken(11) = ecken(0)
        ecken(11).y = ecken(0).y + myLI.h

        ' ecken(12) lies one BE along X from ecken(0), matching the extrusion length passed with
        ' the twelve profile points.
        ecken(12) = ecken(0)
        ecken(12).x = ecken(0).x + myLI.BE

        RL = Draw3Dobjects.PlaSurProj(12, ecken, myLI.BE)
        halbRohrKoerper.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, RL)
        RL.Dispose()

        '---------------------------------------------------------------------


        For cnt = 0 To 1
            ' GT = 0 adds a cylinder of diameter D1 just outside the pipe at |y| = R + D1/2,
            ' running from z = -LiEMass + c down to the pipe axis height. Otherwise it adds a
            ' BE-long box of width D1 beside the pipe over the same heights. Each pass uses the
            ' side given by Utils.posneg(cnt).
            If myLI.GT = 0 Then
                ecken(0).x = 0
                ecken(0).y = -((LiRohrDM / 2) + (myLI.D1 / 2)) * Utils.posneg(cnt)
                ecken(0).z = -LiEMass + myLI.c
                ecken(1) = ecken(0)
                ecken(1).z = ecken(0).z - myLI.c
                RL = Draw3Dobjects.PlaZyl(ecken(0), ecken(1), myLI.D1)
                halbRohrKoerper.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, RL)
                RL.Dispose()
            Else
                ecken(0).x = -myLI.BE / 2
                ecken(0).y = -(LiRohrDM / 2) * Utils.posneg(cnt)
                ecken(0).z = -LiEMass + myLI.c
                ecken(1) = ecken(0)
                ecken(1).y = ecken(1).y - (myLI.D1 * Utils.posneg(cnt))

                ecken(2) = ecken(1)
                ecken(2).x = ecken(2).x + myLI.BE
                ecken(3) = ecken(2)
                ecken(3).y = ecken(0).y
                ecken(4) = ecken(0)
                ecken(4).z = ecken(4).z - myLI.c
                RL = Draw3Dobjects.PlaSurProj(4, ecken, -myLI.c)
                halbRohrKoerper.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, RL)
                RL.Dispose()
            End If
        Next

        ' A BE by D1 rectangle beside the pipe, spanning y from -R to -R - D1 at axis height. It
        ' is passed to PlaEckbo with the centre ecken(4) on the pipe axis and angles 0 to PI.
        ecken(0).x = -myLI.BE / 2
        ecken(0).y = -(LiRohrDM / 2)
        ecken(0).z = -LiEMass
        ecken(1) = ecken(0)
        ecken(1).y = ecken(1).y - myLI.D1
        ecken(2) = ecken(1)
        ecken(2).x = ecken(2).x + myLI.BE
        ecken(3) = ecken(2)
        ecken(3).y = ecken(0).y

        ecken(4).x = 0.0
        ecken(4).y = 0.0
        ecken(4).z = -LiEMass

        RL = Draw3Dobjects.PlaEckbo(ecken, ecken(4), 0, System.Math.PI)
        halbRohrKoerper.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, RL)
        RL.Dispose()


        Li_44_standard = halbRohrKoerper  'HalbKoerperOben
    End Function
End Module
