Imports Autodesk.AutoCAD.DatabaseServices

Module LiType54

    ''' <summary>
    ''' The last two characters select the table, as in strLiTyp: "19" and "29" give a half shell
    ''' under the pipe, "39" a round bar under the pipe. Any other ending gives Nothing. The pipe
    ''' runs along X with its centre at z = -LiEMass.
    ''' </summary>
    Function Li54(ByVal strLiArtikel As String) As Solid3d
        Dim new_sld As Solid3d

        Select Case Right(strLiArtikel, 2)
            Case "19"
                Dim TYP As TYPE54_19 = DimDataDb.LiDB_GetType54_19(strLiArtikel)
                new_sld = Li_54_Schale(TYP.s, TYP.l, TYP.Rmin)
            Case "29"
                ' The wall of this table is in Sx.
                Dim TYP As TYPE54_29 = DimDataDb.LiDB_GetType54_29(strLiArtikel)
                new_sld = Li_54_Schale(TYP.Sx, TYP.l, TYP.Rmin)
            Case "39"
                new_sld = Li_54_39(strLiArtikel)
            Case Else
                Return Nothing
        End Select

        AddXdataToLISEGApart(new_sld, strLiArtikel, LiEMass, -99999, -99999)
        Return new_sld
    End Function

    ''' <summary>
    ''' Half shell with wall s and length l round the lower half of the pipe. With insertPartManual
    ''' the pipe is the smallest one the part fits, of radius Rmin.
    ''' </summary>
    Function Li_54_Schale(ByVal s As Double, ByVal l As Double, ByVal Rmin As Double) As Solid3d
        Dim pkt(4) As Vector

        If insertPartManual = True Then
            LiRohrDM = 2 * Rmin
        End If

        ' A rectangle beside the pipe at its centre height, from the pipe surface outward by s,
        ' turned half a turn about the pipe axis pkt(4) by PlaEckbo.
        pkt(0).x = -l / 2
        pkt(0).y = -LiRohrDM / 2
        pkt(0).z = -LiEMass
        pkt(1) = pkt(0)
        pkt(1).y = pkt(0).y - s
        pkt(2) = pkt(1)
        pkt(2).x = pkt(2).x + l
        pkt(3) = pkt(2)
        pkt(3).y = pkt(0).y

        pkt(4).x = 0
        pkt(4).y = 0
        pkt(4).z = -LiEMass

        Return Draw3Dobjects.PlaEckbo(pkt, pkt(4), 0, System.Math.PI)
    End Function

    ''' <summary>
    ''' Round bar of size s and length l along X against the underside of the pipe.
    ''' </summary>
    Function Li_54_39(ByVal strLiArtikel As String) As Solid3d
        Dim pkt(1) As Vector
        Dim TYP As TYPE54_39 = DimDataDb.LiDB_GetType54_39(strLiArtikel)

        pkt(0).x = -TYP.l / 2
        pkt(0).y = 0
        pkt(0).z = -LiEMass - LiRohrDM / 2 - TYP.s / 2
        pkt(1) = pkt(0)
        pkt(1).x = pkt(0).x + TYP.l

        Return Draw3Dobjects.PlaZyl(pkt(0), pkt(1), TYP.s)
    End Function

End Module
