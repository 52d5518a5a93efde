''' <summary>
''' Reads the culture's decimal separator once, as the second character of CStr(1.3), then reuses
''' it.
''' </summary>
Module Localization
    Dim strDecimalSeparator As String

    Public Function DecimalSeparator() As String

        If strDecimalSeparator = "" Then
            strDecimalSeparator = Mid(CStr(1.3), 2, 1)
        End If

        DecimalSeparator = strDecimalSeparator

    End Function

End Module
