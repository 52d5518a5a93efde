''' <summary>
''' Squares numbers and takes square roots, returning 0 for any input within 1E-8 of zero, so tiny
''' negative values give 0 rather than NaN.
''' </summary>
Module Math
    Function nmQuadrat(ByVal x As Double) As Double

        nmQuadrat = System.Math.Pow(x, 2)

    End Function

    Function nmWurzel(ByVal x As Double) As Double
        If System.Math.Abs(x) < 0.00000001 Then
            nmWurzel = 0
        Else
            nmWurzel = System.Math.Sqrt(x)
        End If
    End Function

End Module
