''' <summary>
''' Panel for support layer and block-or-group insertion; controls come from the designer file.
''' </summary>
Public Class ToolPalette_DrwSettings

    ''' <summary>
    ''' Fills the layer list before setting its Text from the stored layer name.
    ''' </summary>
    Private Sub UserControl1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cbLayerSupport.Items.AddRange(dlg_VelvavexAcadPlugInSettings.LayerNames)
        cbLayerSupport.Text = My.VelvavexAcadPlugInSettings.Layer_Support
        cbBlockGroupSelection.Text = If(My.VelvavexAcadPlugInSettings.UseGroup, "Gruppe", "Block")
        cbPartAsBlock.Checked = My.VelvavexAcadPlugInSettings.PartAsBlock
    End Sub

    ''' <summary>
    ''' Copies the controls back into the settings; UseGroup is True only when the combo text is
    ''' exactly "Gruppe", so "Block" or any other text stores False.
    ''' </summary>
    Friend Sub StoreSettings()
        My.VelvavexAcadPlugInSettings.Layer_Support = cbLayerSupport.Text
        My.VelvavexAcadPlugInSettings.UseGroup = (cbBlockGroupSelection.Text = "Gruppe")
        My.VelvavexAcadPlugInSettings.PartAsBlock = cbPartAsBlock.Checked
    End Sub
End Class
