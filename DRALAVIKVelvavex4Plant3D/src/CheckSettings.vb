' Checks the active drawing for the support layer named in the plug-in settings, and checks
' whether GlobalDbVar.DimDataDb.Dbok reports zero. With OnlyInfo set, a problem is only written to
' the command line. Otherwise an alert is shown and Commands.lise_set is called. Without an active
' document, neither check reports anything.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Class CheckSettings
    ''' <summary>
    ''' Runs only the layer check, not CheckDbSettings.
    ''' </summary>
    Public Shared Sub CheckAll(ByVal OnlyInfo As Boolean)
        CheckDoc4DralavikSupportLayer(OnlyInfo)

    End Sub
    Public Shared Sub CheckDoc4DralavikSupportLayer(ByVal OnlyInfo As Boolean)
        Dim LayerFound As Boolean = False
        LogAndPrint(String.Format("Search for layer {0} in document ...", My.VelvavexAcadPlugInSettings.Layer_Support))

        Dim mydoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If mydoc <> Nothing Then

            Dim mydb As Autodesk.AutoCAD.DatabaseServices.Database = mydoc.Database
                ' The transaction only reads the layer table and is disposed without a commit.
                Using AcTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = mydb.TransactionManager.StartTransaction

                    Dim acLyrTbl As Autodesk.AutoCAD.DatabaseServices.LayerTable = AcTrans.GetObject(mydb.LayerTableId, OpenMode.ForRead)

                    For Each acObjId As ObjectId In acLyrTbl
                        ' get the layer table record from the object ID and open it for read
                        Dim acLyrTblRec As LayerTableRecord = AcTrans.GetObject(acObjId, OpenMode.ForRead)
                        ' Names are compared upper-cased, so a layer named supports matches a
                        ' setting of SUPPORTS; the first match ends the scan.
                        If My.VelvavexAcadPlugInSettings.Layer_Support.ToUpper = acLyrTblRec.Name.ToUpper Then
                            LayerFound = True
                            Exit For
                        End If
                    Next

                End Using


            If Not LayerFound Then
                If OnlyInfo Then
                    mydoc.Editor.WriteMessage(vbNewLine & My.Resources.Velvavex4AcadSelectedLayerForDRALAVIKSupportsNo)
                Else
                    Application.ShowAlertDialog(My.Resources.Velvavex4AcadSelectedLayerForDRALAVIKSupportsNo)

                    'Command Dialog öffnen
                    Commands.lise_set()
                End If
            End If
        End If


    End Sub

    Public Shared Sub CheckDbSettings(ByVal OnlyInfo As Boolean)
        If Application.DocumentManager.MdiActiveDocument <> Nothing Then
            ' Any nonzero result from Dbok counts as a wrong database setting and is logged before
            ' it is reported.
            If GlobalDbVar.DimDataDb.Dbok() <> 0 Then
                Dim str = My.Resources.DatabaseSettingNotCorrectPleaseCheck
                LogAndPrint(str)
                If OnlyInfo Then
                    Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(str & vbNewLine)
                Else
                    Application.ShowAlertDialog(str)
                    Call Commands.lise_set()
                End If
            End If

        End If
    End Sub

End Class
