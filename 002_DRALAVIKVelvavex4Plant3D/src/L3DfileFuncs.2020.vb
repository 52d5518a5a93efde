Partial Module L3DfileFuncs
    Public Sub ProcessL3D2020(ByVal filename As String, ByVal UseZoomToSupport As Boolean)
    End Sub
End Module
