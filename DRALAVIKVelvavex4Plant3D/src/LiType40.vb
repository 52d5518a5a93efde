Imports Autodesk.AutoCAD.DatabaseServices
Imports DRALAVIK.Velvavex4Plant3D.TypeStructs
'
Module LiType40
#Region "Li40-HALBSCHELLE KOMPLETT ZUM SCHWEISSEN (AB DN 100)"
    '
    Public Function Li40(ByVal strLiArtikel As String) As Solid3d
        '
        Dim eTa(15) As Vector
        Dim sPartTmp As Solid3d = Nothing, sPartNew As Solid3d = Nothing
        '
        Dim lityp40 As TYPE40 = GlobalDbVar.DimDataDb.LiDB_GetType40(strLiArtikel)
        '
        If GlobalVars.insertPartManual Then
            GlobalVars.LiRohrDM = lityp40.DA
            ' In manual insertion the pipe diameter comes from DA, and LiEMass becomes minus the
            ' radius. That makes -LiEMass, the z of the points below, equal to the radius. Both
            ' globals keep these values after the call.
            GlobalVars.LiEMass = -GlobalVars.LiRohrDM / 2
        End If
        '
        For i As Integer = 0 To 1
            ' Each pass places a vertical cylinder sized by D2, offset in y by posneg(i) times
            ' (LiRohrDM + D2)/2, running between z = -LiEMass and 0.
            eTa(0).x = 0 : eTa(0).y = posneg(i) * (GlobalVars.LiRohrDM + lityp40.D2) / 2 : eTa(0).z = -GlobalVars.LiEMass
            eTa(1) = eTa(0)
            eTa(1).z = 0
            ' The first cylinder becomes the base solid. The second is united into it and then
            ' disposed, as it is not added to any database.
            If sPartNew Is Nothing Then
                sPartNew = Draw3Dobjects.PlaZyl(eTa(0), eTa(1), lityp40.D2)
            Else
                sPartTmp = Draw3Dobjects.PlaZyl(eTa(0), eTa(1), lityp40.D2)
                sPartNew.BooleanOperation(BooleanOperationType.BoolUnite, sPartTmp)
                sPartTmp.Dispose()
            End If
        Next
        '
        eTa(0).x = 0 : eTa(0).y = -GlobalVars.LiRohrDM / 2 : eTa(0).z = -GlobalVars.LiEMass
        eTa(1) = eTa(0)
        eTa(1).y = eTa(0).y - lityp40.D2
        eTa(2).x = lityp40.D2 / 2 : eTa(2).y = -(GlobalVars.LiRohrDM + lityp40.D2) / 2 : eTa(2).z = -GlobalVars.LiEMass
        eTa(3).x = 0 : eTa(3).y = 0 : eTa(3).z = -GlobalVars.LiEMass
        '
        sPartTmp = Draw3Dobjects.PlaRob(Math.PI, eTa(3), eTa)
        sPartNew.BooleanOperation(BooleanOperationType.BoolUnite, sPartTmp)
        sPartTmp.Dispose()
        '

        If GlobalVars.insertPartManual Then TransformObjFuncs.MoveObject(sPartNew, 0, 0, GlobalVars.LiEMass)
        '
        xDataFuncs.AddXdataToLISEGApart(sPartNew, strLiArtikel, -99999, -99999, -99999)
        '
        Li40 = sPartNew
        '
    End Function
#End Region
End Module
