''' <summary>
''' Matrix helpers for the solid builders in Draw3Dobjects.
''' </summary>
Module TransformMatrixFuncs

    ''' <summary>
    ''' Fills matrix(3, 3) with a rotation that turns +Z onto the direction (dx, dy, dz). Row i,
    ''' column j is matrix(i, j), for points written as columns, so the third column is the unit
    ''' direction and the first two columns complete a right-handed frame. There is no
    ''' translation. A solid built along +Z from the origin then points from the origin along the
    ''' direction. A zero direction gives the identity.
    ''' </summary>
    Public Sub GetAlignZMatrix(ByRef matrix(,) As Double, ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Dim i, j As Integer
        Dim len, lenXY As Double
        Dim ax(2), ay(2), az(2) As Double

        For i = 0 To 3
            For j = 0 To 3
                matrix(i, j) = 0
            Next
        Next
        matrix(3, 3) = 1

        len = System.Math.Sqrt(dx * dx + dy * dy + dz * dz)
        If len < 0.000000001 Then
            matrix(0, 0) = 1
            matrix(1, 1) = 1
            matrix(2, 2) = 1
            Exit Sub
        End If
        az(0) = dx / len
        az(1) = dy / len
        az(2) = dz / len

        ' The new X axis is Z x direction, which lies in the XY plane. For a direction along Z
        ' itself the world X axis is kept; the new Y axis then follows from Z' x X'.
        lenXY = System.Math.Sqrt(az(0) * az(0) + az(1) * az(1))
        If lenXY < 0.000000001 Then
            ax(0) = 1
            ax(1) = 0
            ax(2) = 0
        Else
            ax(0) = -az(1) / lenXY
            ax(1) = az(0) / lenXY
            ax(2) = 0
        End If
        ay(0) = az(1) * ax(2) - az(2) * ax(1)
        ay(1) = az(2) * ax(0) - az(0) * ax(2)
        ay(2) = az(0) * ax(1) - az(1) * ax(0)

        For i = 0 To 2
            matrix(i, 0) = ax(i)
            matrix(i, 1) = ay(i)
            matrix(i, 2) = az(i)
        Next
    End Sub

End Module
