''' <summary>
''' Builds the 3D solid for a clamp part from dimensions that DimDataDb returns for the article and
''' the shared width LiBreiteEing. A closed outline of lines and arcs around a pipe of diameter
''' LiRohrDM is extruded into a half shell. A copy turned half a turn about Z is united with it,
''' then four cylinders along X are added and the article's xdata is attached. For manual insertion
''' it also writes the shared LiDreh90 and LiRohrDM, and LiRohrDM must hold a usable value before
''' the trigonometry runs.
''' </summary>
Module LiType45
    Public Function Li45(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d ' T8
        Dim x(15) As TypeDefs.vector
        Dim Entit() As Autodesk.AutoCAD.DatabaseServices.Entity
        Dim ind As Integer
        Dim krmPlate1, temp_krm As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim alpha01, alpha02 As Double
        Dim WinkelNeigungL, winkelNeigungR As Double
        Dim nullPunkt As TypeDefs.vector, ra01, ra02 As Double
        Dim db As TypeStructs.TYPE45
        krmPlate1 = Nothing
        temp_krm = Nothing
        ind = -1

        nullPunkt = New TypeDefs.vector
        nullPunkt.x = 0
        nullPunkt.y = 0
        nullPunkt.z = 0

        'Get the LiDaten
        db = DimDataDb.LiDB_GetType45(strLiArtikel, LiBreiteEing)
        If insertPartManual = True Then
            LiDreh90 = 0
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If


        ' alpha01 is the angle at which the straight edge x = F/2 meets the pipe circle, from
        ' sin(alpha01) = (F/2)/(LiRohrDM/2). With F = 60 and LiRohrDM = 100 it is asin(0.6) ≈
        ' 0.6435, so ra01 = 50·0.8 = 40 is the y where line and arc join. If F exceeds LiRohrDM,
        ' Asin returns NaN and so do all derived points.
        alpha01 = Math.Asin(db.F / LiRohrDM)
        ra01 = LiRohrDM / 2 * Math.Cos(alpha01)
        WinkelNeigungL = Math.PI - 2 * alpha01

        ' Same construction for the outer face, offset by the plate thickness s: the edge sits at
        ' x = F/2 + s on a circle of radius LiRohrDM/2 + s. With s = 10 and the numbers above,
        ' sin(alpha02) = 80/120 and ra02 ≈ 44.7.
        alpha02 = Math.Asin((db.F + 2 * db.s) / (LiRohrDM + 2 * db.s))
        ra02 = (LiRohrDM / 2 + db.s) * Math.Cos(alpha02)
        winkelNeigungR = Math.PI - 2 * alpha02

        ' x(10) is the arc centre, on the Z axis at height e, and the whole outline lies in the
        ' plane z = e.
        x(10).x = 0 : x(10).y = 0 : x(10).z = db.e
        x(11) = x(10) : x(11).z = x(11).z - db.B

        x(0).x = db.F / 2
        x(0).y = -(LiBreiteEing / 2) - db.c
        x(0).z = x(10).z
        x(1) = x(0) : x(1).y = -ra01
        ' Entities are appended in path order, each starting where the previous one ended, so the
        ' nine pieces form one closed loop: inner edge, inner arc, inner edge, end step, outer
        ' edge, outer arc, outer edge, end step back.
        ind += 1 : ReDim Preserve Entit(ind) : Entit(ind) = CreateLine(x(0), x(1), "Z")
        ' The arc spans -π/2+alpha01 to π/2-alpha01, the +X side, so its endpoints (F/2, ∓ra01)
        ' meet the straight edges exactly.
        ind += 1 : ReDim Preserve Entit(ind) : Entit(ind) = CreateArc(x(10), LiRohrDM / 2, -Math.PI / 2 + alpha01, Math.PI / 2 - alpha01, "Z")

        x(0).y = ra01
        x(1).y = LiBreiteEing / 2 + db.c
        ind += 1 : ReDim Preserve Entit(ind) : Entit(ind) = CreateLine(x(0), x(1), "Z")
        x(0) = x(1) : x(1).x = x(1).x + db.s
        ind += 1 : ReDim Preserve Entit(ind) : Entit(ind) = CreateLine(x(0), x(1), "Z")
        x(0) = x(1) : x(1).y = ra02
        ind += 1 : ReDim Preserve Entit(ind) : Entit(ind) = CreateLine(x(0), x(1), "Z")
        ind += 1 : ReDim Preserve Entit(ind) : Entit(ind) = CreateArc(x(10), LiRohrDM / 2 + db.s, -Math.PI / 2 + alpha02, Math.PI / 2 - alpha02, "Z")
        x(0).y = -ra02
        x(1).y = -(LiBreiteEing / 2) - db.c
        ind += 1 : ReDim Preserve Entit(ind) : Entit(ind) = CreateLine(x(0), x(1), "Z")
        x(0) = x(1) : x(1).x = x(1).x - db.s
        ind += 1 : ReDim Preserve Entit(ind) : Entit(ind) = CreateLine(x(0), x(1), "Z")


        ' ra01 is reused here as the extrusion depth db.B, because its arc value is no longer
        ' needed once the outline exists.
        ra01 = db.B
        krmPlate1 = PlaSurProjFromFaceDef(Entit, -ra01, "XY")

        'complete body of first part
        temp_krm = krmPlate1.Clone
        ' Turning the copy by π about Z mirrors the half shell onto the -X side, so the union
        ' closes the ring around the pipe.
        RotateObjectAboutZ(temp_krm, Math.PI)
        krmPlate1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, temp_krm) : temp_krm.Dispose()

        'move to second position
        x(0).x = nullPunkt.x - db.y / 2
        x(0).y = nullPunkt.y - LiBreiteEing / 2
        x(0).z = nullPunkt.z
        x(1) = x(0) : x(1).x = x(0).x + db.y
        temp_krm = PlaZyl(x(0), x(1), db.D1)
        krmPlate1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, temp_krm) : temp_krm.Dispose()

        'move to third position
        x(0).x = nullPunkt.x - db.y / 2
        x(0).y = nullPunkt.y + LiBreiteEing / 2
        x(0).z = nullPunkt.z
        x(1) = x(0) : x(1).x = x(0).x + db.y
        temp_krm = PlaZyl(x(0), x(1), db.D1)
        krmPlate1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, temp_krm) : temp_krm.Dispose()

        'move to fourth position
        x(0).x = nullPunkt.x - db.x / 2
        x(0).y = nullPunkt.y - db.a
        x(0).z = nullPunkt.z
        x(1) = x(0) : x(1).x = x(0).x + db.x
        temp_krm = PlaZyl(x(0), x(1), db.D1)
        krmPlate1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, temp_krm) : temp_krm.Dispose()

        'move to fifth position
        x(0).x = nullPunkt.x - db.x / 2
        x(0).y = nullPunkt.y + db.a
        x(0).z = nullPunkt.z
        x(1) = x(0) : x(1).x = x(0).x + db.x
        temp_krm = PlaZyl(x(0), x(1), db.D1)
        krmPlate1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, temp_krm) : temp_krm.Dispose()



        'xdata
        AddXdataToLISEGApart(krmPlate1, strLiArtikel, -99999, LiBreiteEing, -99999)

        Li45 = krmPlate1
    End Function
End Module
