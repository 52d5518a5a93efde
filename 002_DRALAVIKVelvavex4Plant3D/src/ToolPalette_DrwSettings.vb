''' <summary>
''' Panel for support layer and block-or-group insertion; controls come from the designer file.
''' </summary>
Public Class ToolPalette_DrwSettings

    Private Sub UserControl1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
