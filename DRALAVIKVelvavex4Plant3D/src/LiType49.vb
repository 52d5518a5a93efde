' Builds the 3D solid for articles of type 49 from dimension records looked up by the article
' string. Li49 picks one of three builders from characters five and six of the article, then
' attaches Xdata carrying the article to the result. Each builder draws a closed outline of lines
' and arcs, extrudes it, and adds rotated copies and cylinders by Boolean union, disposing each
' temporary solid once it is united. The builders read the pipe diameter and turn from GlobalVars.
' For a manual insertion they first overwrite those globals, so that step must run before any
' geometry that uses LiRohrDM.
Imports System.Math
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Module LiType49

    ''' <summary>
    ''' The Xdata call below receives whichever solid the chosen builder returned, together with the
    ''' article and three fixed -99999 values.
    ''' </summary>
    Public Function Li49(ByVal strLiArtikel As String) As Solid3d
        ' Mid and < compare strings here, not numbers. "05" sorts below "10" and goes to Li_49_0,
        ' "21" has "1" as its sixth character and goes to Li_49_1, and "13" goes to Li_49_2. A
        ' code like "9A" sorts above "10", so it is tested on its sixth character.
        If Mid(strLiArtikel, 5, 2) < "10" Then
            Li49 = Li_49_0(strLiArtikel)
        ElseIf Mid(strLiArtikel, 6, 1) = "1" Or Mid(strLiArtikel, 6, 1) = "2" Then
            Li49 = Li_49_1(strLiArtikel)
        Else
            Li49 = Li_49_2(strLiArtikel)
        End If

        ' --------------- Xdata for DRALAVIK-part
        AddXdataToLISEGApart(Li49, strLiArtikel, -99999, -99999, -99999)
    End Function

    ''' <summary>
    ''' Builds two flat plates of thickness t that face each other across y = 0, from one closed
    ''' six-line outline with sizes A, B and C taken from the type 49_0 record.
    ''' </summary>
    Public Function Li_49_0(ByVal strLiArtikel As String) As Solid3d
        Dim p(15) As Vector, curve() As Entity
        Dim solTmp As Solid3d = Nothing, solTmp2 As Solid3d = Nothing

        With DimDataDb.LiDB_GetType49_0(strLiArtikel)

            ' --------------- calc all points necessary for the calculation / drawing
            If GlobalVars.insertPartManual Then
                ' Only this builder also fixes LiBreiteArtikel on manual insertion, which sets the
                ' plate spacing below.
                GlobalVars.LiDreh90 = 0
                GlobalVars.LiBreiteArtikel = 100
                GlobalVars.LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
            End If

            p(0).x = -.t / 2
            ' The inner face sits at y = -(LiBreiteArtikel + 3)/2. After the mirror below the
            ' plates stand LiBreiteArtikel + 3 apart, e.g. 103 for the manual width of 100.
            p(0).y = -(GlobalVars.LiBreiteArtikel + 3) / 2
            p(0).z = 0
            ' Trace with width 100, C = 20, B = 40, A = 30: p0 (y -51.5, z 0), p1 (-71.5, 0), p2
            ' (-71.5, 40), p3 (-41.5, 40), p4 (-41.5, 20), p5 (-51.5, 20). The upper flange
            ' therefore reaches A - C = 10 past the inner face.
            p(1) = p(0)
            p(1).y -= .C
            p(2) = p(1)
            p(2).z += .B
            p(3) = p(2)
            p(3).y += .A
            p(4) = p(3)
            p(4).z -= .B / 2
            p(5) = p(4) : p(5).y = p(0).y
            ' The last line returns from p(5) to p(0), closing the outline that is then extruded
            ' by t.
            ReDim curve(5)
            curve(0) = CreateLine(p(0), p(1), "X")
            curve(1) = CreateLine(p(1), p(2), "X")
            curve(2) = CreateLine(p(2), p(3), "X")
            curve(3) = CreateLine(p(3), p(4), "X")
            curve(4) = CreateLine(p(4), p(5), "X")
            curve(5) = CreateLine(p(5), p(0), "X")
            solTmp = PlaSurProjFromFaceDef(curve, .t, "YZ")
            solTmp2 = solTmp.Clone
            ' A half turn about Z sends (x, y) to (-x, -y), so the copy lands on the positive-y
            ' side, and the union yields one solid holding both plates.
            RotateObjectAboutZ(solTmp2, PI)
            solTmp.BooleanOperation(BooleanOperationType.BoolUnite, solTmp2)
            solTmp2.Dispose()
            Li_49_0 = solTmp

        End With
    End Function

    ''' <summary>
    ''' Builds a band of thickness s around the pipe circle of diameter LiRohrDM, with upright legs
    ''' to height h and a foot of width B at z = 0. The half outline is mirrored across y = 0,
    ''' extruded by a and joined with cross cylinders of diameter D2.
    ''' </summary>
    Public Function Li_49_1(ByVal strLiArtikel As String) As Solid3d
        Dim DM1, DM2, DM3 As Double
        Dim p(15) As Vector, curve() As Entity
        Dim solTmp As Solid3d = Nothing, solTmp2 As Solid3d = Nothing
        Dim alpha1, alpha2, alpha3 As Double
        Dim ptTmp As Vector
        With DimDataDb.LiDB_GetType49_1(strLiArtikel)

            ' --------------- calc all points necessary for the calculation / drawing
            If GlobalVars.insertPartManual Then
                GlobalVars.LiDreh90 = 0
                GlobalVars.LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
            End If
            solTmp = Nothing
            ptTmp.x = 0
            ptTmp.y = 0
            ptTmp.z = .e
            ' sin alpha1 = (F/2)/(LiRohrDM/2), so DM1 is the height above the centre where the
            ' inner leg face y = -F/2 meets the circle. Example: LiRohrDM 100 and F 60 give alpha1
            ' = 36.87° and DM1 = 50 × 0.8 = 40. Math.Asin returns NaN if F exceeds LiRohrDM.
            alpha1 = Asin(.F / GlobalVars.LiRohrDM)
            DM1 = GlobalVars.LiRohrDM / 2 * Cos(alpha1)
            ' This is the same construction on the outer circle of radius LiRohrDM/2 + s at
            ' half-width F/2 + s, so the last line of the profile ends on the outer arc.
            alpha2 = Asin((.F + 2 * .s) / (GlobalVars.LiRohrDM + 2 * .s))
            DM2 = (GlobalVars.LiRohrDM / 2 + .s) * Cos(alpha2)
            ' alpha3 and DM3 locate where the line y = -s meets the outer circle, so the vertical
            ' edge drawn at y = -s stops DM3 below the centre.
            alpha3 = Asin(.s / (GlobalVars.LiRohrDM / 2 + .s))
            DM3 = (GlobalVars.LiRohrDM / 2 + .s) * Cos(alpha3)

            ' p(10) is the pipe centre at height e in the drawing plane x = -a/2, and both arcs
            ' are centred on it.
            p(10).x = -.a / 2
            p(10).y = 0
            p(10).z = .e
            p(11) = p(10)
            p(11).x = .a / 2

            ' The outline runs from the leg top at height h down the inner leg face to the circle,
            ' along the inner arc to its lowest point, and straight down y = 0 to the base. It
            ' then goes out along the foot to -B/2, up s, back to y = -s, up to the outer circle,
            ' along the outer arc, and up the outer leg face to h.
            p(0).x = p(10).x
            p(0).y = -.F / 2 - .s
            p(0).z = .h
            p(1) = p(0)
            p(1).y += .s
            ReDim curve(0)
            curve(UBound(curve)) = CreateLine(p(0), p(1), "X")
            p(0) = p(1)
            p(1).z = p(10).z + DM1
            ReDim Preserve curve(UBound(curve) + 1)
            curve(UBound(curve)) = CreateLine(p(0), p(1), "X")
            ReDim Preserve curve(UBound(curve) + 1)
            curve(UBound(curve)) = CreateArc(p(10), GlobalVars.LiRohrDM / 2, PI / 2 + alpha1, PI / 2 * 3, "X")

            ' y = 0 is the mirror plane, so this edge and the foot form only half the part; the
            ' copy turned about Z supplies the other half.
            p(0).y = 0
            p(0).z = .e - GlobalVars.LiRohrDM / 2
            p(1) = p(0)
            p(1).z = 0
            ReDim Preserve curve(UBound(curve) + 1)
            curve(UBound(curve)) = CreateLine(p(0), p(1), "X")
            p(0) = p(1)
            p(1).y = p(1).y - .B / 2
            ReDim Preserve curve(UBound(curve) + 1)
            curve(UBound(curve)) = CreateLine(p(0), p(1), "X")
            p(0) = p(1)
            p(1).z = p(1).z + .s
            ReDim Preserve curve(UBound(curve) + 1)
            curve(UBound(curve)) = CreateLine(p(0), p(1), "X")
            p(0) = p(1)
            p(1).y = -.s
            ReDim Preserve curve(UBound(curve) + 1)
            curve(UBound(curve)) = CreateLine(p(0), p(1), "X")
            p(0) = p(1)
            p(1).z = p(10).z - DM3
            ReDim Preserve curve(UBound(curve) + 1)
            curve(UBound(curve)) = CreateLine(p(0), p(1), "X")
            ReDim Preserve curve(UBound(curve) + 1)
            curve(UBound(curve)) = CreateArc(p(10), GlobalVars.LiRohrDM / 2 + .s, PI / 2 + alpha2, PI / 2 * 3 - alpha3, "X")

            p(0).y = -.F / 2 - .s
            p(0).z = p(10).z + DM2
            p(1) = p(0)
            p(1).z = .h
            ReDim Preserve curve(UBound(curve) + 1)
            curve(UBound(curve)) = CreateLine(p(0), p(1), "X")

            ' The half turn about Z sends y to -y and completes the outline across y = 0.
            solTmp = PlaSurProjFromFaceDef(curve, .a, "YZ")
            solTmp2 = solTmp.Clone
            RotateObjectAboutZ(solTmp2, PI)
            solTmp.BooleanOperation(BooleanOperationType.BoolUnite, solTmp2)
            solTmp2.Dispose()

            ' --------------- correction of the outer diameter if less than the pipe diameter
            p(0).x = 0 : p(0).y = -3 * .s : p(0).z = .n + .l
            p(1) = p(0)
            p(1).y = p(0).y + 6 * .s
            solTmp2 = PlaZyl(p(0), p(1), .D2)
            solTmp.BooleanOperation(BooleanOperationType.BoolUnite, solTmp2)
            solTmp2.Dispose()


            ' With c = 0 one cylinder sits at height n on x = 0. Otherwise two sit at x = ±c/2,
            ' and one more at height O is added only when O is non-zero.
            If .c = 0 Then
                p(0).x = 0 : p(0).y = 0 - 3 * .s : p(0).z = .n
                p(1) = p(0)
                p(1).y = p(0).y + 6 * .s
                solTmp2 = PlaZyl(p(0), p(1), .D2)
                solTmp.BooleanOperation(BooleanOperationType.BoolUnite, solTmp2)
                solTmp2.Dispose()

            Else
                p(0).x = -.c / 2 : p(0).y = -3 * .s : p(0).z = .n
                p(1) = p(0)
                p(1).y = p(0).y + 6 * .s
                solTmp2 = PlaZyl(p(0), p(1), .D2)
                solTmp.BooleanOperation(BooleanOperationType.BoolUnite, solTmp2)
                solTmp2.Dispose()

                p(0).x = .c / 2 : p(0).y = -3 * .s : p(0).z = .n
                p(1) = p(0)
                p(1).y = p(0).y + 6 * .s
                solTmp2 = PlaZyl(p(0), p(1), .D2)
                solTmp.BooleanOperation(BooleanOperationType.BoolUnite, solTmp2)
                solTmp2.Dispose()

                ' --------------- for old manifold in inline with backslash, two small wholes are drilled
                If .O <> 0 Then
                    p(0).x = 0 : p(0).y = -3 * .s : p(0).z = .O
                    p(1) = p(0)
                    p(1).y = p(0).y + 6 * .s
                    solTmp2 = PlaZyl(p(0), p(1), .D2)
                    solTmp.BooleanOperation(BooleanOperationType.BoolUnite, solTmp2)
                    solTmp2.Dispose()
                End If
            End If
            Li_49_1 = solTmp

        End With
    End Function

    ''' <summary>
    ''' Builds an open channel of height vFF with walls t, its turned copies about the pipe axis at
    ''' height E1, inner plates, saddle pieces that follow the pipe, and four spacer cylinders. The
    ''' variant code after the sixth character chooses which copies are added.
    ''' </summary>
    Public Function Li_49_2(ByVal strLiArtikel As String) As Solid3d
        ' Everything after the sixth character is the variant code. Substring throws for an
        ' article shorter than six characters. Exactly six characters gives an empty typ, which
        ' turns off the 45° turn of matTmp below.
        Dim typ As String = strLiArtikel.Substring(6, strLiArtikel.Length - 6)
        Dim alpha1, DM1 As Double
        Dim DM2, alpha2 As Double
        Dim curve() As Entity
        Dim p(15) As Vector
        Dim solTmp As Solid3d = Nothing, solTmp2 As Solid3d, solTmp3 As Solid3d
        Dim solUbolt As Solid3d
        Dim normSolContPlate As Solid3d = Nothing, solDrilling As Solid3d
        Dim matTmp As Matrix3d
        Dim KreisPosCalculated As Boolean

        ' The record is held in a local variable because the G rule below changes .vFF before any
        ' geometry reads it.
        Dim data49 As TypeStructs.TYPE49_2 = DimDataDb.LiDB_GetType49_2(strLiArtikel)
        With data49

            If GlobalVars.insertPartManual Then
                GlobalVars.LiDreh90 = 0
                GlobalVars.LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
            End If

            'if '-'und 75% verringerung
            If InStr(strLiArtikel, "G") > 0 Then
                ' Example: E1 = 100 and vFF = 80 give 0.8 > 0.75, so vFF becomes 53.6. With E1 = 0
                ' the Double division yields Infinity instead of throwing. The reduced vFF feeds
                ' every later step: channel height, plate height and the cut-out profile below.
                If .vFF / .E1 > 0.75 Then
                    .vFF = 0.67 * .vFF
                End If
            End If

            ' --------------- calc all points necessary for the calculation / drawing
            p(0).x = -.a / 2 : p(0).y = -.BB / 2 : p(0).z = .vFF
            p(1) = p(0) : p(1).x = p(1).x + .t
            ReDim curve(0)
            curve(UBound(curve)) = CreateLine(p(0), p(1), "X")
            p(0) = p(1) : p(1).z = .t
            ReDim Preserve curve(UBound(curve) + 1)
            curve(UBound(curve)) = CreateLine(p(0), p(1), "X")
            p(0) = p(1) : p(1).x = .a / 2 - .t
            ReDim Preserve curve(UBound(curve) + 1)
            curve(UBound(curve)) = CreateLine(p(0), p(1), "X")
            p(0) = p(1) : p(1).z = .vFF
            ReDim Preserve curve(UBound(curve) + 1)
            curve(UBound(curve)) = CreateLine(p(0), p(1), "X")
            p(0) = p(1) : p(1).x = p(1).x + .t
            ReDim Preserve curve(UBound(curve) + 1)
            curve(UBound(curve)) = CreateLine(p(0), p(1), "X")
            p(0) = p(1) : p(1).z = 0
            ReDim Preserve curve(UBound(curve) + 1)
            curve(UBound(curve)) = CreateLine(p(0), p(1), "X")
            p(0) = p(1) : p(1).x = -.a / 2
            ReDim Preserve curve(UBound(curve) + 1)
            curve(UBound(curve)) = CreateLine(p(0), p(1), "X")
            p(0) = p(1) : p(1).z = .vFF
            ReDim Preserve curve(UBound(curve) + 1)
            curve(UBound(curve)) = CreateLine(p(0), p(1), "X")

            p(10).x = 0 : p(10).y = 0 : p(10).z = 0
            p(11).x = 0 : p(11).y = .BB : p(11).z = 0
            solTmp = PlaSurProjFromFaceDef(curve, .BB, "YZ")

            ' --------------- sucon-base plate is symmetric for pipes >= 4"
            ' --------------- calculation of angle for symmetric down-on-pipe plates
            Dim alpha3 As Double

            ' Each copy clones solTmp together with its earlier copies, so the angles add up. For
            ' G4 the first step gives 0 and 90, turning both by 270 adds 270, and turning all by
            ' 180 adds 180. G3 ends with 0, 90, 270; G2A with 0, 90; G2P with 0, 180. Other codes
            ' keep the single channel.
            If typ = "G3" Or _
                typ = "G4" Or _
                typ = "G2A" Then

                Dim rotPtTmp As New Point3d(0, 0, .E1)
                matTmp = Matrix3d.Rotation(PI / 2, Vector3d.XAxis, rotPtTmp)
                solTmp2 = CType(solTmp.Clone, Solid3d)
                solTmp2.TransformBy(matTmp)
                solTmp.BooleanOperation(BooleanOperationType.BoolUnite, solTmp2)
                solTmp2.Dispose()
            End If

            If typ = "G3" Or _
                typ = "G4" Then
                Dim rotPtTmp As New Point3d(0, 0, .E1)
                matTmp = Matrix3d.Rotation(PI / 2 * 3, Vector3d.XAxis, rotPtTmp)
                solTmp2 = CType(solTmp.Clone, Solid3d)
                solTmp2.TransformBy(matTmp)
                solTmp.BooleanOperation(BooleanOperationType.BoolUnite, solTmp2)
                solTmp2.Dispose()
            End If

            If typ = "G4" Or typ = "G2P" Then
                Dim rotPtTmp As New Point3d(0, 0, .E1)
                matTmp = Matrix3d.Rotation(PI, Vector3d.XAxis, rotPtTmp)
                solTmp2 = CType(solTmp.Clone, Solid3d)
                solTmp2.TransformBy(matTmp)
                solTmp.BooleanOperation(BooleanOperationType.BoolUnite, solTmp2)
                solTmp2.Dispose()
            End If

            ' The plate is a t-thick slab centred on y = 0 between the inner wall faces, rising
            ' from the floor top at z = t to z = vFF - s.
            p(0).x = -.a / 2 + .t : p(0).y = -.t / 2 : p(0).z = .t
            p(1) = p(0) : p(1).x = p(0).x + .a - 2 * .t
            p(2) = p(1) : p(2).y = p(1).y + .t
            p(3) = p(2) : p(3).x = p(0).x
            p(4) = p(0) : p(4).z = p(0).z + .vFF - .s - .t
            ' The height passed is vFF - s - t, the z distance from p(0) to p(4).
            normSolContPlate = PlaSurProj(4, p, p(4).z - p(0).z)
            ' solTmp3 keeps an unjoined plate for the turned copies below, because
            ' normSolContPlate is disposed right after the union.
            solTmp3 = CType(normSolContPlate.Clone, Solid3d)
            solTmp.BooleanOperation(BooleanOperationType.BoolUnite, normSolContPlate)
            normSolContPlate.Dispose()

            ' Unlike the channel copies, each rotation here clones only the single plate kept in
            ' solTmp3, giving one plate per listed angle. solTmp3 must stay undisposed until all copies are made.
            If typ = "G3" Or _
                typ = "G4" Or _
                typ = "G2A" Then
                Using solRot As Solid3d = CType(solTmp3.Clone, Solid3d)
                    solRot.TransformBy(Matrix3d.Rotation(PI / 2, Vector3d.XAxis, New Point3d(0, 0, .E1)))
                    solTmp.BooleanOperation(BooleanOperationType.BoolUnite, solRot)
                End Using
            End If

            If typ = "G3" Or _
                typ = "G4" Then
                Using solRot As Solid3d = CType(solTmp3.Clone, Solid3d)
                    solRot.TransformBy(Matrix3d.Rotation(PI / 2 * 3, Vector3d.XAxis, New Point3d(0, 0, .E1)))
                    solTmp.BooleanOperation(BooleanOperationType.BoolUnite, solRot)
                End Using
            End If

            If typ = "G2P" Or typ = "G4" Then
                Using solRot As Solid3d = CType(solTmp3.Clone, Solid3d)
                    solRot.TransformBy(Matrix3d.Rotation(PI, Vector3d.XAxis, New Point3d(0, 0, .E1)))
                    solTmp.BooleanOperation(BooleanOperationType.BoolUnite, solRot)
                End Using
            End If
            ' solTmp3 is released only after every turned plate has been cloned from it; the name
            ' is reused for a saddle copy further down.
            solTmp3.Dispose()

            ' --------------- to calculate the angle for cutting the "U-bolt"-cutout in the base-plate, a subfunction is used
            alpha1 = Asin(.F / GlobalVars.LiRohrDM)
            DM1 = GlobalVars.LiRohrDM / 2 * Cos(alpha1)
            alpha2 = Asin((.F + 2 * .s) / (GlobalVars.LiRohrDM + 2 * .s))
            DM2 = (GlobalVars.LiRohrDM / 2 + .s) * Cos(alpha2)

            ' alpha3 holds a length here: the extrusion depth B. With the centre at x = (-a + t -
            ' B)/2, the piece is centred on x = -a/2 + t/2, the mid-plane of the left wall, where
            ' the spacer cylinders below also sit.
            p(10).x = (-.a + .t - .B) / 2 : p(10).y = 0 : p(10).z = .E1
            p(11) = p(10)
            p(11).x = p(11).x + .B
            ' The saddle outline lies on x = p(10).x. It runs along a flat at z = E1 - F/2 from y
            ' = -(e + c) to the inner circle, along the inner arc to y = DM1, and on along the
            ' flat to e + c. It then drops s, returns to the outer circle, follows the outer arc,
            ' and closes back at the start.
            p(0).x = p(10).x : p(0).y = -.e - .c : p(0).z = .E1 - .F / 2 - .s
            p(1) = p(0) : p(1).z = p(1).z + .s
            ReDim curve(0)
            curve(UBound(curve)) = CreateLine(p(0), p(1), "X")
            p(0) = p(1) : p(1).y = -DM1
            ReDim Preserve curve(UBound(curve) + 1)
            curve(UBound(curve)) = CreateLine(p(0), p(1), "X")
            ReDim Preserve curve(UBound(curve) + 1)
            curve(UBound(curve)) = CreateArc(p(10), GlobalVars.LiRohrDM / 2, PI + alpha1, PI * 2 - alpha1, "X")
            p(0).y = DM1
            p(1) = p(0) : p(1).y = p(10).y + .e + .c
            ReDim Preserve curve(UBound(curve) + 1)
            curve(UBound(curve)) = CreateLine(p(0), p(1), "X")
            p(0) = p(1) : p(1).z = p(1).z - .s
            ReDim Preserve curve(UBound(curve) + 1)
            curve(UBound(curve)) = CreateLine(p(0), p(1), "X")
            p(0) = p(1) : p(1).y = DM2
            ReDim Preserve curve(UBound(curve) + 1)
            curve(UBound(curve)) = CreateLine(p(0), p(1), "X")
            ReDim Preserve curve(UBound(curve) + 1)
            curve(UBound(curve)) = CreateArc(p(10), GlobalVars.LiRohrDM / 2 + .s, PI + alpha2, PI * 2 - alpha2, "X")
            p(0).y = -DM2
            p(1).y = -.e - .c
            ReDim Preserve curve(UBound(curve) + 1)
            curve(UBound(curve)) = CreateLine(p(0), p(1), "X")

            ' matTmp is a 45° turn about the X axis through the pipe centre (0, 0, E1). It is
            ' applied to the saddles and to the spacer cylinders only when KreisPosCalculated is
            ' set.
            matTmp = Matrix3d.Rotation(PI / 4, Vector3d.XAxis, New Point3d(0, 0, .E1))
            alpha3 = .B
            solUbolt = PlaSurProjFromFaceDef(curve, alpha3, "YZ")
            solTmp3 = CType(solUbolt.Clone, Solid3d)
            ' A half turn about X through the origin maps z to -z, and moving up by 2·E1 gives z'
            ' = 2·E1 - z. Together these equal a half turn about the pipe axis, so this copy sits
            ' above the centre.
            RotateObjectAboutX(solTmp3, PI)
            MoveObject(solTmp3, 0, 0, 2 * .E1)
            solTmp2 = CType(solUbolt.Clone, Solid3d)
            ' The half turn about Z moves each saddle from the left wall's mid-plane to the right
            ' one at x = a/2 - t/2.
            RotateObjectAboutZ(solTmp2, PI)

            Dim solTmp2_1 As Solid3d = CType(solTmp3.Clone, Solid3d)
            RotateObjectAboutZ(solTmp2_1, PI)

            KreisPosCalculated = Not (typ.Equals(String.Empty))

            If KreisPosCalculated Then
                solUbolt.TransformBy(matTmp)
                solTmp3.TransformBy(matTmp)
                solTmp2.TransformBy(matTmp)
                solTmp2_1.TransformBy(matTmp)
            End If

            ' The four saddles, below and above the centre on each wall, are united, and then each
            ' temporary solid is disposed.
            solTmp.BooleanOperation(BooleanOperationType.BoolUnite, solUbolt)
            solTmp.BooleanOperation(BooleanOperationType.BoolUnite, solTmp3)
            solTmp.BooleanOperation(BooleanOperationType.BoolUnite, solTmp2)
            solTmp.BooleanOperation(BooleanOperationType.BoolUnite, solTmp2_1)
            solUbolt.Dispose()
            solTmp3.Dispose()
            solTmp2.Dispose()
            solTmp2_1.Dispose()

            ' --------------- " the cutout inside the base-plate for a pipe > 4" have to be increased

            Dim pt1 As Double
            Dim pt2 As Double
            Dim pt3 As Double
            Dim rad As Double

            ' Only the rad output is used. When the call returns False this whole profile is
            ' skipped. Example: E1 - vFF = 60, LiRohrDM/2 + s = 60 and rad = 30 give alpha1 =
            ' Asin(0.5) = 30°.
            If geometriccalcs.calc_schnittpunkt(Atan(PI / 3), -1, 0, .BB / 2, .E1 - .vFF, GlobalVars.LiRohrDM / 2 + .s, pt1, rad, pt2, pt3) Then
                p(10).x = -.a / 2 : p(10).y = 0 : p(10).z = .E1
                alpha1 = Asin((.E1 - .vFF - rad) / (GlobalVars.LiRohrDM / 2 + .s))
                ReDim curve(0)
                ' The arc's end points are read back from the Arc entity so the straight lines
                ' join it exactly. The outline runs from the arc start to (-BB/2, vFF), across to
                ' BB/2, and back to the arc end.
                Dim arcTmp1 As Arc = CType(CreateArc(p(10), GlobalVars.LiRohrDM / 2, PI + alpha1, PI * 2 - alpha1, "X"), Arc)
                curve(UBound(curve)) = arcTmp1
                p(0).x = arcTmp1.StartPoint.X
                p(0).y = arcTmp1.StartPoint.Y
                p(0).z = arcTmp1.StartPoint.Z
                p(1).x = p(0).x : p(1).y = -.BB / 2 : p(1).z = .vFF
                ReDim Preserve curve(UBound(curve) + 1)
                curve(UBound(curve)) = CreateLine(p(0), p(1), "X")
                p(0) = p(1) : p(1).y = .BB / 2
                ReDim Preserve curve(UBound(curve) + 1)
                curve(UBound(curve)) = CreateLine(p(0), p(1), "X")
                p(0) = p(1) : p(1).x = arcTmp1.EndPoint.X : p(1).y = arcTmp1.EndPoint.Y : p(1).z = arcTmp1.EndPoint.Z
                ReDim Preserve curve(UBound(curve) + 1)
                curve(UBound(curve)) = CreateLine(p(0), p(1), "X")
                p(0) = p(1)
                p(0).x = p(0).x + .t : alpha3 = .t
                ' alpha3 again holds a length, the wall thickness t. Its copy turned about Z covers the
                ' opposite wall.
                solDrilling = PlaSurProjFromFaceDef(curve, alpha3, "YZ")
                solTmp2 = CType(solDrilling.Clone, Solid3d)
                RotateObjectAboutZ(solTmp2, PI)
                solTmp.BooleanOperation(BooleanOperationType.BoolUnite, solTmp2)
                solTmp.BooleanOperation(BooleanOperationType.BoolUnite, solDrilling)
                solTmp2.Dispose()
                solDrilling.Dispose()
            End If

            ' --------------- if dam will be used for spacer function
            p(0).x = -.a / 2 + .t / 2 : p(0).y = -.e : p(0).z = .E1 + 2 * .F
            p(1) = p(0) : p(1).z = p(0).z - 4 * .F
            normSolContPlate = PlaZyl(p(0), p(1), .D2)
            ' The shared matTmp keeps the cylinders turned 45° together with the saddles; with an
            ' empty variant code both stay unturned.
            If KreisPosCalculated = True Then
                normSolContPlate.TransformBy(matTmp)
            End If
            solTmp.BooleanOperation(BooleanOperationType.BoolUnite, normSolContPlate)
            normSolContPlate.Dispose()
            p(0).x = -.a / 2 + .t / 2 : p(0).y = .e : p(0).z = .E1 + 2 * .F
            p(1) = p(0) : p(1).z = p(0).z - 4 * .F
            normSolContPlate = PlaZyl(p(0), p(1), .D2)
            If KreisPosCalculated = True Then
                normSolContPlate.TransformBy(matTmp)
            End If
            solTmp.BooleanOperation(BooleanOperationType.BoolUnite, normSolContPlate)
            normSolContPlate.Dispose()
            p(0).x = .a / 2 - .t / 2 : p(0).y = -.e : p(0).z = .E1 + 2 * .F
            p(1) = p(0) : p(1).z = p(0).z - 4 * .F
            normSolContPlate = PlaZyl(p(0), p(1), .D2)
            If KreisPosCalculated = True Then
                normSolContPlate.TransformBy(matTmp)
            End If
            solTmp.BooleanOperation(BooleanOperationType.BoolUnite, normSolContPlate)
            normSolContPlate.Dispose()
            p(0).x = .a / 2 - .t / 2 : p(0).y = .e : p(0).z = .E1 + 2 * .F
            p(1) = p(0) : p(1).z = p(0).z - 4 * .F
            normSolContPlate = PlaZyl(p(0), p(1), .D2)
            If KreisPosCalculated = True Then
                normSolContPlate.TransformBy(matTmp)
            End If
            solTmp.BooleanOperation(BooleanOperationType.BoolUnite, normSolContPlate)
            normSolContPlate.Dispose()
            Li_49_2 = solTmp

        End With
    End Function

End Module
