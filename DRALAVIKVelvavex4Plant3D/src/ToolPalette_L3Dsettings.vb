''' <summary>
''' Panel for hangermark layer, text height, zoom and overwrite-confirmation options.
''' </summary>
Public Class ToolPalette_L3Dsettings

    ''' <summary>
    ''' Load and StoreSettings map the same six settings to the same controls, so a new option needs
    ''' a line in each.
    ''' </summary>
    Private Sub UserControl1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        tbFontHeight.Text = My.VelvavexAcadPlugInSettings.HangermarkFontHeight
        chkbChangeToModelSpace.Checked = My.VelvavexAcadPlugInSettings.ChangeToModelSpace
        chkbSkipConfirmOverride.Checked = My.VelvavexAcadPlugInSettings.SkipOverrideDialog
        chkbZoomToSupport.Checked = My.VelvavexAcadPlugInSettings.ZoomToSupport
        cbLayerHangermark.Items.AddRange(dlg_VelvavexAcadPlugInSettings.LayerNames)
        cbLayerHangermark.Text = My.VelvavexAcadPlugInSettings.Layer_Hangermark
        chkbWriteHangermark.Checked = My.VelvavexAcadPlugInSettings.Show_Hangermark
    End Sub

    Friend Sub StoreSettings()
        ' Val reads only the leading number, so "2.5mm" stores 2.5 and empty or non-numeric text
        ' stores 0; Val always takes a period as the decimal point, so "2,5" stores 2.
        My.VelvavexAcadPlugInSettings.HangermarkFontHeight = Val(tbFontHeight.Text)
        My.VelvavexAcadPlugInSettings.ChangeToModelSpace = chkbChangeToModelSpace.Checked
        My.VelvavexAcadPlugInSettings.SkipOverrideDialog = chkbSkipConfirmOverride.Checked
        My.VelvavexAcadPlugInSettings.ZoomToSupport = chkbZoomToSupport.Checked
        My.VelvavexAcadPlugInSettings.Layer_Hangermark = cbLayerHangermark.Text
        My.VelvavexAcadPlugInSettings.Show_Hangermark = chkbWriteHangermark.Checked
    End Sub
End Class
