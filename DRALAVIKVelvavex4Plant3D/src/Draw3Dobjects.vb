' Builds AutoCAD Solid3d bodies in memory from profiles given as point lists, a circle or caller
' entities. Each profile goes through Region.CreateFromCurves, and the first region is extruded
' (straight or tapered) or revolved. The temporary curves and regions are disposed before the new
' solid is returned, and the caller then owns it. Cylinders and cones are modelled along the Z
' axis from the origin, rotated with a matrix from TransformMatrixFuncs.GetAlignZMatrix and then
' moved to the start point. The functions declare no return type, so callers receive Object;
' Cross3D is a separate vector helper.
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports DRALAVIK.Velvavex4Plant3D.GlobalVars
Imports DRALAVIK.Velvavex4Plant3D.GlobalFunctions


Module Draw3Dobjects
   ''' <summary>
   ''' Takes ownership of the caller's entities: the Finally block disposes them whether the
   ''' extrusion succeeds or throws, so the caller must not use them afterwards.
   ''' </summary>
   Public Function PlaSurProjFromFaceDef(entity() As Entity, dicke As Double, Optional FacePlane As String = "YZ")
      Dim colDBObjs As New DBObjectCollection
      Dim i As Integer
      For i = LBound(entity) To UBound(entity)
         colDBObjs.Add(entity(i))
      Next
      Try
         Dim regCol As DBObjectCollection = Region.CreateFromCurves(colDBObjs)
         Dim reg As Region = regCol(0)
         ' Flips the extrusion direction when any normal component is negative. For example, a
         ' normal of (0,0,-1) turns dicke 5 into -5, and so does (1,-0.1,0).
         If reg.Normal.X < 0 Or reg.Normal.Y < 0 Or reg.Normal.Z < 0 Then dicke = -dicke
         Dim solergebnis As New Solid3d
         ' A taper angle of 0 gives a straight prism of the profile.
         solergebnis.Extrude(reg, dicke, 0)

         regCol.Dispose()
         reg.Dispose()
        Return solergebnis
      Catch ex As Exception
         Throw ex
      Finally
         For Each p As Entity In colDBObjs
            p.Dispose()
         Next
         colDBObjs.Dispose()

         For i = LBound(entity) To UBound(entity)
            entity(i).Dispose()
         Next
      End Try
   End Function
   ''' <summary>
   ''' Uses the first num entries of vectors as the vertices of one closed profile, so the array
   ''' must hold at least num points. On failure the partly built solid is disposed and the
   ''' exception is rethrown.
   ''' </summary>
   Public Function PlaSurProj(num As Integer, ByRef vectors() As TypeDefs.Vector, dicke As Double)
      Dim i As Integer
      Dim solergebnis As Solid3d = Nothing
      '   *******************Pl.über ein Viereck laufen***************************************
      '                                 *********var: Vectorenzahl***************************
      Dim plaspts As New Point3dCollection()
      For i = 0 To num - 1
         plaspts.Add(New Point3d(vectors(i).x, vectors(i).y, vectors(i).z))
      Next
      ' The True flag closes the polyline from the last vertex back to the first, so the first
      ' point need not be repeated.
      Dim polyline As New Polyline3d(Poly3dType.SimplePoly, plaspts, True) '.SimplePoly

      Dim plaColl As New DBObjectCollection
      plaColl.Add(polyline)

      Dim regCol As DBObjectCollection = Nothing
      Try
         ' Create our Region from the provided DBObjectCollection
         ' (which contains our closed Polyline3d)
         regCol = Region.CreateFromCurves(plaColl)
         Dim reg As Region = regCol(0)
         If reg.Normal.X < 0 Or reg.Normal.Y < 0 Or reg.Normal.Z < 0 Then dicke = -dicke
         solergebnis = New Solid3d()
         solergebnis.Extrude(reg, dicke, 0)
         reg.Dispose()
      Catch ex As Exception
         If solergebnis IsNot Nothing Then solergebnis.Dispose()
         Throw ex
      Finally
         ' regCol stays Nothing when CreateFromCurves throws; otherwise every region in it is
         ' disposed, reg included.
         If regCol IsNot Nothing Then
            For Each r As DBObject In regCol
               r.Dispose()
            Next
         End If
         For Each p As Entity In plaColl
            p.Dispose()
         Next
         plaColl.Dispose()

         polyline.Dispose()
      End Try

      Return solergebnis

   End Function
   ''' <summary>
   ''' Revolves the same kind of closed profile about the axis through AxisPoint along Axisdir;
   ''' angle is in radians, as Solid3d.Revolve expects.
   ''' </summary>
   Public Function PlaSurRevolve(num As Integer, ByRef vectors() As TypeDefs.Vector, ByRef AxisPoint As TypeDefs.Vector, ByRef Axisdir As TypeDefs.Vector, angle As Double)
      Dim i As Integer
      Dim solergebnis As Solid3d = Nothing
      '   *******************Pl.über ein Viereck laufen***************************************
      '                                 *********var: Vectorenzahl***************************
      Dim plaspts As New Point3dCollection()
      For i = 0 To num - 1
         plaspts.Add(New Point3d(vectors(i).x, vectors(i).y, vectors(i).z))
      Next
      Dim polyline As New Polyline3d(Poly3dType.SimplePoly, plaspts, True) '.SimplePoly

      Dim plaColl As New DBObjectCollection
      plaColl.Add(polyline)

      Dim regCol As DBObjectCollection = Nothing
      Try
         ' Create our Region from the provided DBObjectCollection
         ' (which contains our closed Polyline3d)
         regCol = Region.CreateFromCurves(plaColl)
         Dim reg As Region = regCol(0)
         Dim pnt As New Point3d(AxisPoint.x, AxisPoint.y, AxisPoint.z)
         Dim vct As New Vector3d(Axisdir.x, Axisdir.y, Axisdir.z)
         solergebnis = New Solid3d()
         solergebnis.Revolve(reg, pnt, vct, angle)
         reg.Dispose()
      Finally
         If regCol IsNot Nothing Then
            For Each r As DBObject In regCol
               r.Dispose()
            Next
         End If
         For Each p As Entity In plaColl
            p.Dispose()
         Next
         plaColl.Dispose()

         polyline.Dispose()
      End Try

      Return solergebnis

   End Function

   ''' <summary>
   ''' Returns Nothing when the two points are less than 0.001 apart, disposing the unused solid
   ''' first.
   ''' </summary>
   Public Function PlaZyl(StartPoint As TypeDefs.Vector, EndPoint As TypeDefs.Vector, diameter As Double)

      Dim zuTrans As New Solid3d
      Dim pntCenter As Point3d
      Dim rohrlen As Double
      Dim dx, dy, dz As Double

      Dim Radius As Double = diameter / 2
      dx = EndPoint.x - StartPoint.x
      dy = EndPoint.y - StartPoint.y
      dz = EndPoint.z - StartPoint.z

      rohrlen = CalcFuncs3D.XYZDistance(StartPoint, EndPoint)
      If Abs(rohrlen) < 0.001 Then zuTrans.Dispose() : Return Nothing

      ' CreateFrustum centres the body on the origin along Z, so shifting by half the length puts
      ' the base at z=0. A length of 100 then spans z from 0 to 100.
      pntCenter = New Point3d(0, 0, rohrlen / 2)
      zuTrans.CreateFrustum(rohrlen, Radius, Radius, Radius)
      TransformObjFuncs.MoveObject(zuTrans, pntCenter.X, pntCenter.Y, pntCenter.Z)

      Dim matrix(3, 3) As Double
      dx = EndPoint.x - StartPoint.x
      dy = EndPoint.y - StartPoint.y
      dz = EndPoint.z - StartPoint.z
      ' The 4x4 matrix is flattened row by row into the 16 values Matrix3d takes; element (i,ii)
      ' goes to index i*4+ii, so (1,3) lands at 7.
      TransformMatrixFuncs.GetAlignZMatrix(matrix, dx, dy, dz)

      Dim oneDarray(15) As Double
      Dim i, ii As Integer
      For i = 0 To 3
         For ii = 0 To 3
            oneDarray(i * 4 + ii) = matrix(i, ii)
         Next
      Next
      zuTrans.TransformBy(New Matrix3d(oneDarray))
      ' The move comes after the rotation so that the rotation turns about the base at the origin;
      ' moving first would swing the cylinder around the world origin.
      TransformObjFuncs.MoveObject(zuTrans, StartPoint.x, StartPoint.y, StartPoint.z)
      Return zuTrans

   End Function

   ''' <summary>
   ''' Builds a cone frustum from a circle of diameter Dstart that has only its radius set, extruded
   ''' along Z with a taper. It returns Nothing for lengths under 0.001.
   ''' </summary>
   Public Function PlaKonZyl(StartPoint As TypeDefs.Vector, EndPoint As TypeDefs.Vector, Dstart As Double, Dend As Double)

      Dim rohrlen As Double
      Dim dx, dy, dz As Double

      Dim alpha As Double
      rohrlen = CalcFuncs3D.XYZDistance(StartPoint, EndPoint)
      If Abs(rohrlen) < 0.001 Then Return Nothing
      Dim myCircle As New Circle
      myCircle.Radius = Dstart / 2
      Dim myCol As New DBObjectCollection
      myCol.Add(myCircle)
      Dim regCol As DBObjectCollection = Region.CreateFromCurves(myCol)
      Dim reg As Region = regCol(0)
      ' Taper from the radius change over the length. For example, Dstart 20, Dend 10 and length
      ' 50 give Atan2(5, 50), about 0.0997 rad, narrowing toward the end. Dend larger than Dstart
      ' gives a negative angle, which widens the solid.
      alpha = Atan2((Dstart - Dend) / 2, rohrlen)
      Dim solergebnis As New Solid3d
      solergebnis.Extrude(reg, rohrlen, alpha)
      Dim matrix(3, 3) As Double

      dx = EndPoint.x - StartPoint.x
      dy = EndPoint.y - StartPoint.y
      dz = EndPoint.z - StartPoint.z

      TransformMatrixFuncs.GetAlignZMatrix(matrix, dx, dy, dz)

      Dim oneDarray(15) As Double
      Dim i, ii As Integer
      For i = 0 To 3
         For ii = 0 To 3
            oneDarray(i * 4 + ii) = matrix(i, ii)
         Next
      Next
      solergebnis.TransformBy(New Matrix3d(oneDarray))
      TransformObjFuncs.MoveObject(solergebnis, StartPoint.x, StartPoint.y, StartPoint.z)

      myCircle.Dispose()
      For Each p As Entity In myCol
         p.Dispose()
      Next
      myCol.Dispose()
      regCol.Dispose()
      reg.Dispose()

      Return solergebnis

   End Function

   ''' <summary>
   ''' Cross product of two 3-element arrays, returned as a new Double(2); (1,0,0) × (0,1,0) gives
   ''' (0,0,1).
   ''' </summary>
   Public Function Cross3D(ByVal a, ByVal B)
      Dim c(2) As Double
      c(0) = a(1) * B(2) - a(2) * B(1)
      c(1) = -(a(0) * B(2) - a(2) * B(0))
      c(2) = a(0) * B(1) - a(1) * B(0)
      Cross3D = c
   End Function

   ''' <summary>
   ''' Only upkt(0) and upkt(1) are read. The circle lies in a plane normal to Z at upkt(0)'s x and
   ''' z, centred midway between the two y values; y values 10 and 30 give centre y 20 and radius
   ''' 10. It is revolved by drehwinkel about the axis through Center.
   ''' </summary>
   Public Function PlaRob(drehwinkel As Double, Center As TypeDefs.Vector, upkt() As TypeDefs.Vector)


      Dim myAxis As Vector3d
      Dim myCol As DBObjectCollection
      Dim midCenter As Point3d
      Dim revCenter As Point3d = New Point3d(Center.x, Center.y, Center.z)
      midCenter = New Point3d(upkt(0).x, upkt(0).y + (upkt(1).y - upkt(0).y) / 2, upkt(0).z)
      Dim radius As Double = Abs(upkt(0).y - upkt(1).y) / 2
      Dim circ As New Circle(midCenter, Vector3d.ZAxis, radius)
      myCol = New DBObjectCollection
      myCol.Add(circ)
      Dim regCol As DBObjectCollection = Region.CreateFromCurves(myCol)
      Dim reg As Region = regCol(0)

      Dim solergebnis As New Solid3d
      'Rev.axis
      myAxis = New Vector3d(-1, 0, 0)

      solergebnis.Revolve(reg, revCenter, myAxis, drehwinkel)

      circ.Dispose()
      regCol.Dispose()
      reg.Dispose()
      For Each p As Entity In myCol
         p.Dispose()
      Next
      myCol.Dispose()

      Return solergebnis

   End Function

   ''' <summary>
   ''' Reads exactly four corners, ecken(0) to ecken(3), as a closed profile and revolves it by
   ''' winkel about the +X axis through Center.
   ''' </summary>
   Public Function PlaEckbo(ByRef ecken() As TypeDefs.Vector, Center As TypeDefs.Vector, achse As Integer, winkel As Double)
      Dim myAxis As Vector3d
      Dim cent2 As Point3d
      Dim myCol As DBObjectCollection
      Dim i As Integer
      Dim plaspts As New Point3dCollection()
      For i = 0 To 3
         plaspts.Add(New Point3d(ecken(i).x, ecken(i).y, ecken(i).z))
      Next
      Dim polyline As New Polyline3d(Poly3dType.SimplePoly, plaspts, True) '.SimplePoly

      myCol = New DBObjectCollection
      myCol.Add(polyline)
      Dim regCol As DBObjectCollection = Region.CreateFromCurves(myCol)
      Dim reg As Region = regCol(0)
      cent2 = New Point3d(Center.x, Center.y, Center.z)
      myAxis = New Vector3d(1.0, 0.0, 0.0)
      Dim solergebnis As New Solid3d
      solergebnis.Revolve(reg, cent2, myAxis, winkel)
      plaspts.Dispose()
      polyline.Dispose()
      For Each p As Entity In myCol
         p.Dispose()
      Next
      myCol.Dispose()
      regCol.Dispose()
      reg.Dispose()
      Return solergebnis
   End Function

End Module
