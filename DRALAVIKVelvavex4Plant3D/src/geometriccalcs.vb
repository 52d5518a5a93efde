''' <summary>
''' Finds the two intersection points of a straight line with a circle of radius r centred at (m,n).
''' calc_schnittpunkt takes the line as a·x+B·y+c=0 and compares |a·m+B·n+c| /
''' Math.nmWurzel(Math.nmQuadrat(a)+Math.nmQuadrat(B)) with r. It returns False, leaving the outputs
''' untouched, when that value is not below r, tangency included. calc_schnittpunkte returns False
''' only when py equals n, and returns True in every other case. It solves a quadratic in x in which
''' the local c is the leading coefficient and a the constant term, and then derives each y from its
''' x. Its outputs come in the order X1, x2, Y1, y2, not X1, Y1, x2, y2.
''' </summary>
Module geometriccalcs
   Public Function calc_schnittpunkt(ByVal a As Double,
                              ByVal B As Double,
                              ByVal c As Double,
                              ByVal m As Double,
                              ByVal n As Double,
                              ByVal r As Double,
                              ByRef X1 As Double,
                              ByRef Y1 As Double,
                              ByRef x2 As Double,
                              ByRef y2 As Double) As Boolean

      Dim dabs As Double
      Dim wurz As Double
      Dim wurz2 As Double

      '   *****test, ob Gerade die Kugel schneidet********************
      '                            R ist der Radius der Kugel
      dabs = Math.Abs(a * m + B * n + c) / Math.nmWurzel(Math.nmQuadrat(a) + Math.nmQuadrat(B))
      If dabs < r Then
         wurz = B * Math.nmWurzel(Math.nmQuadrat(r) * (Math.nmQuadrat(a) + Math.nmQuadrat(B)) - Math.nmQuadrat(a * m + B * n + c))
         wurz2 = a * Math.nmWurzel(Math.nmQuadrat(r) * (Math.nmQuadrat(a) + Math.nmQuadrat(B)) - Math.nmQuadrat(a * m + B * n + c))
         X1 = (1 / (Math.nmQuadrat(a) + Math.nmQuadrat(B))) * (Math.nmQuadrat(B) * m - a * B * n - a * c + wurz)
         x2 = (1 / (Math.nmQuadrat(a) + Math.nmQuadrat(B))) * (Math.nmQuadrat(B) * m - a * B * n - a * c - wurz)
         Y1 = (1 / (Math.nmQuadrat(a) + Math.nmQuadrat(B))) * (Math.nmQuadrat(a) * n - a * B * m - B * c - wurz2)
         y2 = (1 / (Math.nmQuadrat(a) + Math.nmQuadrat(B))) * (Math.nmQuadrat(a) * n - a * B * m - B * c + wurz2)
         calc_schnittpunkt = True
      Else : calc_schnittpunkt = False
      End If

   End Function

   Public Function calc_schnittpunkte(ByVal px As Double,
                                      ByVal py As Double,
                                      ByVal m As Double,
                                      ByVal n As Double,
                                      ByVal r As Double,
                                      ByRef X1 As Double,
                                      ByRef x2 As Double,
                                      ByRef Y1 As Double,
                                      ByRef y2 As Double) As Boolean
      Dim a As Double
      Dim b As Double
      Dim c As Double
      Dim rQuadrat As Double

      If py - n = 0 Then calc_schnittpunkte = False : Exit Function

      rQuadrat = Math.nmQuadrat(r)
      c = 1 + Math.nmQuadrat((px - m) / (py - n))
      b = -(2 * m + 2 * ((rQuadrat - Math.nmQuadrat(m) + px * m) / (py - n)) * ((px - m) / (py - n)))
      a = Math.nmQuadrat(m) - rQuadrat + Math.nmQuadrat((rQuadrat - Math.nmQuadrat(m) + px * m) / (py - n))

      X1 = (-b + Math.nmWurzel(Math.nmQuadrat(b) - 4 * a * c)) / (2 * c)
      x2 = (-b - Math.nmWurzel(Math.nmQuadrat(b) - 4 * a * c)) / (2 * c)

      ' Each y from the tangent line through P, so a point below the centre keeps its side.
      Y1 = (rQuadrat - (px - m) * (X1 - m)) / (py - n) + n
      y2 = (rQuadrat - (px - m) * (x2 - m)) / (py - n) + n
      calc_schnittpunkte = True
   End Function

End Module
