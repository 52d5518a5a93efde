' Stand-in for the AutoCAD .NET API (not the real product), written for this project:
' Autodesk.AutoCAD.Windows - the main window (the console host has none, so its handle is zero).

Namespace Autodesk.AutoCAD.Windows

    Public Class Window
        Friend Sub New()
        End Sub

        Public ReadOnly Property Handle As IntPtr
            Get
                Return IntPtr.Zero
            End Get
        End Property
    End Class

End Namespace
