' Builds type 11 solids from dimensions looked up by article code. Li11 extrudes an eight-point
' outline, unites several cylinders and a rectangular plate with it, attaches XData and stores the
' e dimension in DimE_Typ11. When WithType_71_72 is set, Li11m also builds a type 71 solid from a
' derived article, lifts the type 11 solid by mZoffset plus DimE_Typ11 and unites the two. Li11
' must run before that lift because it sets DimE_Typ11, and mZoffset is reset to zero afterwards.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Module LiType11
    Public Function Li11m(ByVal strLiArtikel As String) As Solid3d
        Dim Typ11Solid As Solid3d = Nothing
        Dim TypSolid71 As Solid3d = Nothing
        If WithType_71_72 Then
            Dim str71 As String
            ' Derives the type 71 article as "71", characters 3–4, "6", then character 6; for
            ' "112345" this gives "712365".
            str71 = "71" + Mid(strLiArtikel, 3, 2) + "6" + Mid(strLiArtikel, 6, 1)
            TypSolid71 = LiType71.Li71m(str71)
            Typ11Solid = Li11(strLiArtikel)
            ' DimE_Typ11 was just set by the Li11 call above; reading it before that call would
            ' give the previous part's value.
            Call MoveObject(Typ11Solid, 0, 0, mZoffset + DimE_Typ11)
            TypSolid71.BooleanOperation(BooleanOperationType.BoolUnite, Typ11Solid)
            ' After the union the type 11 solid is no longer needed, so it is disposed.
            Typ11Solid.Dispose()
        Else
            TypSolid71 = Li11(strLiArtikel)
        End If
        ' Reset on both branches so the next build starts without a leftover vertical offset.
        mZoffset = 0.0
        Li11m = TypSolid71
    End Function
    Public Function Li11(ByVal strLiArtikel As String) As Solid3d
        ' The same point array is reused for every shape below, so each block overwrites the
        ' points it needs.
        Dim mPt(7) As Vector
        Dim myPolyLine As Solid3d
        Dim myCylinder As Solid3d
        Dim Dim11 As TYPE11
        Dim11 = DimDataDb.LiDB_GetType11(strLiArtikel)
        ' Saved in the module field for Li11m to use as the lift height.
        DimE_Typ11 = Dim11.e

        ' The outline lies in the plane x = -d/2 and mirrors about y = 0: the points at y = -x,
        ' -a/2 and -l/2 pair with later ones at +x, +a/2 and +l/2.
        mPt(0).x = 0.0
        mPt(0).x = -Dim11.d / 2
        mPt(0).y = -Dim11.x
        mPt(0).z = Dim11.x

        mPt(1).x = mPt(0).x
        mPt(1).y = -Dim11.a / 2
        mPt(1).z = -Dim11.O

        mPt(2) = mPt(1)
        mPt(2).z = mPt(1).z - Dim11.P

        mPt(3).x = mPt(2).x
        mPt(3).y = -Dim11.l / 2
        mPt(3).z = mPt(0).z - Dim11.h

        mPt(4) = mPt(3)
        mPt(4).y = mPt(3).y + Dim11.l

        mPt(5) = mPt(2)
        mPt(5).y = mPt(2).y + Dim11.a

        mPt(6) = mPt(1)
        mPt(6).y = mPt(1).y + Dim11.a

        mPt(7) = mPt(0)
        mPt(7).y = mPt(0).y + 2 * Dim11.x

        ' d, twice the outline's distance from the origin, is passed to PlaSurProj with the eight
        ' points.
        myPolyLine = PlaSurProj(8, mPt, Dim11.d)

        mPt(0).x = 0.0
        mPt(0).y = 0.0
        mPt(0).z = Dim11.x - Dim11.h
        mPt(1) = mPt(0)
        mPt(1).z = mPt(0).z - Dim11.F

        ' Runs down the Z axis from z = x - h for a length F with size DL.
        myCylinder = PlaZyl(mPt(0), mPt(1), Dim11.DL)
        myPolyLine.BooleanOperation(BooleanOperationType.BoolUnite, myCylinder)
        myCylinder.Dispose()

        ' A g by c rectangle centred on the Z axis at the bottom of the first cylinder, passed
        ' with -t1.
        mPt(0).x = -Dim11.g / 2
        mPt(0).y = -Dim11.c / 2
        mPt(0).z = Dim11.x - Dim11.h - Dim11.F

        mPt(1) = mPt(0)
        mPt(1).x = mPt(1).x + Dim11.g

        mPt(2) = mPt(1)
        mPt(2).y = mPt(2).y + Dim11.c

        mPt(3) = mPt(2)
        mPt(3).x = mPt(0).x

        myCylinder = PlaSurProj(4, mPt, -Dim11.t1)
        myPolyLine.BooleanOperation(BooleanOperationType.BoolUnite, myCylinder)
        myCylinder.Dispose()

        mPt(0).x = 0.0
        mPt(0).y = 0.0
        mPt(0).z = Dim11.x - Dim11.h - Dim11.F - Dim11.t1

        mPt(1) = mPt(0)
        ' Ends at -LiEMass - x, so the shared LiEMass value sets how far down this shaft reaches.
        mPt(1).z = -LiEMass - Dim11.x
        myCylinder = PlaZyl(mPt(0), mPt(1), Dim11.DL1)
        myPolyLine.BooleanOperation(BooleanOperationType.BoolUnite, myCylinder)
        myCylinder.Dispose()

        mPt(0).x = 0.0
        ' Two cylinders at y = -z/2 and y = +z/2, each running from z = x - h down by F + 2·t1.
        mPt(0).y = -Dim11.z / 2
        mPt(0).z = Dim11.x - Dim11.h

        mPt(1) = mPt(0)
        mPt(1).z = mPt(0).z - Dim11.F - 2 * Dim11.t1

        myCylinder = PlaZyl(mPt(0), mPt(1), Dim11.m)
        myPolyLine.BooleanOperation(BooleanOperationType.BoolUnite, myCylinder)
        myCylinder.Dispose()

        mPt(0).x = 0.0
        mPt(0).y = Dim11.z / 2
        mPt(0).z = Dim11.x - Dim11.h

        mPt(1) = mPt(0)
        mPt(1).z = mPt(0).z - Dim11.F - 2 * Dim11.t1

        myCylinder = PlaZyl(mPt(0), mPt(1), Dim11.m)
        myPolyLine.BooleanOperation(BooleanOperationType.BoolUnite, myCylinder)

        '-4 XDATA
        AddXdataToLISEGApart(myPolyLine, strLiArtikel, LiEMass, -99999.0, -99999.0)

        myCylinder.Dispose()
        Li11 = myPolyLine
    End Function
    ''' <summary>
    ''' Shared between Li11 and Li11m; it holds the e dimension of the most recent Li11 call.
    ''' </summary>
    Dim DimE_Typ11 As Double
End Module
