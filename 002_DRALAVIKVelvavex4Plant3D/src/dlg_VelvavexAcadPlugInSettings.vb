Public Class dlg_VelvavexAcadPlugInSettings
    Inherits System.Windows.Forms.Form
End Class
