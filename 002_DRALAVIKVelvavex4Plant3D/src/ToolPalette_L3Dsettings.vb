''' <summary>
''' Panel for hangermark layer, text height, zoom and overwrite-confirmation options.
''' </summary>
Public Class ToolPalette_L3Dsettings

    Private Sub UserControl1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
