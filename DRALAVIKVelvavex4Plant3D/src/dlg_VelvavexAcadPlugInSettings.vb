Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Settings dialog: the two panels show the user settings; OK stores and saves them, Cancel keeps them.
''' </summary>
Public Class dlg_VelvavexAcadPlugInSettings

    ''' <summary>
    ''' Names of the layers of the active drawing, for the panels' layer lists.
    ''' </summary>
    Friend Shared Function LayerNames() As Object()
        Dim names As New List(Of Object)
        Dim mydb As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using AcTrans As Transaction = mydb.TransactionManager.StartTransaction
            For Each acObjId As ObjectId In CType(AcTrans.GetObject(mydb.LayerTableId, OpenMode.ForRead), LayerTable)
                names.Add(CType(AcTrans.GetObject(acObjId, OpenMode.ForRead), LayerTableRecord).Name)
            Next
        End Using
        Return names.ToArray
    End Function

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ToolPalette_DrwSettings1.StoreSettings()
        ToolPalette_L3Dsettings1.StoreSettings()
        My.VelvavexAcadPlugInSettings.saveUserSettings()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
