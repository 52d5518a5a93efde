''' <summary>
''' Provides squaring and a square root that returns 0 near zero, plus thin wrappers so calls
''' written as Math.X still reach System.Math even though this module's name hides it.
''' </summary>
Module Math
    Public Function nmQuadrat(ByVal x As Double) As Double
        nmQuadrat = x ^ 2
    End Function

    Public Function nmWurzel(ByVal x As Double) As Double
        ' Inputs within 1e-8 of zero, including small negatives such as -1e-9, give 0 instead of
        ' NaN; larger negatives still give NaN from Sqrt.
        If System.Math.Abs(x) < 0.00000001 Then
            nmWurzel = 0
        Else
            nmWurzel = System.Math.Sqrt(x)
        End If
    End Function

    ' This module's name hides System.Math, so the System.Math members the code calls as Math.X
    ' are passed on here.
    Public Const PI As Double = System.Math.PI

    Public Function Abs(ByVal x As Double) As Double
        Abs = System.Math.Abs(x)
    End Function

    Public Function Acos(ByVal x As Double) As Double
        Acos = System.Math.Acos(x)
    End Function

    Public Function Asin(ByVal x As Double) As Double
        Asin = System.Math.Asin(x)
    End Function

    Public Function Cos(ByVal x As Double) As Double
        Cos = System.Math.Cos(x)
    End Function

    Public Function Sin(ByVal x As Double) As Double
        Sin = System.Math.Sin(x)
    End Function

    Public Function Tan(ByVal x As Double) As Double
        Tan = System.Math.Tan(x)
    End Function

    ''' <summary>
    ''' System.Math.Round rounds halves to even, so 2.5 gives 2 and 3.5 gives 4.
    ''' </summary>
    Public Function Round(ByVal x As Double) As Double
        Round = System.Math.Round(x)
    End Function

    Public Function Max(ByVal x As Double, ByVal y As Double) As Double
        Max = System.Math.Max(x, y)
    End Function
End Module
