''' <summary>
''' Caches the current culture's decimal separator, found once by formatting 1.3 as text and taking
''' its second character.
''' </summary>
Module Localization
    Private strDecimalSeparator As String
    Public Function DecimalSeparator() As String
        Dim strTemp As String
        If strDecimalSeparator = "" Then
            ' Testvalue in String konvertieren
            strTemp = CStr(1.3)
            ' Nachkommastelle extrahieren
            strDecimalSeparator = Mid(strTemp, 2, 1)
        End If
        DecimalSeparator = strDecimalSeparator
    End Function
End Module
