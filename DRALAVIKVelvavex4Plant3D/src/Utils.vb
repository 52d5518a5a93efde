''' <summary>
''' Small helpers for the part generators.
''' </summary>
Module Utils

    ''' <summary>
    ''' Sign for the two mirror halves of a part built in a For 0 To 1 loop: 0 (and False) gives
    ''' -1, 1 gives +1. Any value above 1, such as the 2 a counter holds after such a loop, also
    ''' gives +1.
    ''' </summary>
    Public Function posneg(ByVal i As Integer) As Integer
        If i > 0 Then
            posneg = 1
        Else
            posneg = -1
        End If
    End Function

End Module
