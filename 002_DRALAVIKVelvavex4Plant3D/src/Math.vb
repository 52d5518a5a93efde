Module Math
    Public Function nmQuadrat(ByVal x As Double) As Double
        nmQuadrat = x ^ 2
    End Function

    Public Function nmWurzel(ByVal x As Double) As Double
        ' Near-zero values, even tiny negatives from rounding, return 0 instead of NaN.
        If System.Math.Abs(x) < 0.00000001 Then
            nmWurzel = 0
        Else
            nmWurzel = System.Math.Sqrt(x)
        End If
    End Function
End Module
