Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Factors between millimetres, the unit of the catalog, and the drawing units set in the
''' drawing's Insunits.
''' </summary>
Module UnitConverter

    ''' <summary>
    ''' Drawing units per millimetre: 1 for millimetres, 0.001 for metres, 1/25.4 for inches. A
    ''' unitless drawing, and any unit not listed, counts as millimetres.
    ''' </summary>
    Public Function MM2AcadUnits(ByVal db As Database) As Double
        Select Case db.Insunits
            Case UnitsValue.Centimeters
                Return 0.1
            Case UnitsValue.Meters
                Return 0.001
            Case UnitsValue.Inches
                Return 1 / 25.4
            Case UnitsValue.Feet
                Return 1 / 304.8
            Case Else
                Return 1
        End Select
    End Function

    ''' <summary>
    ''' Millimetres per drawing unit, the inverse of MM2AcadUnits.
    ''' </summary>
    Public Function AcadUnits2MM(ByVal db As Database) As Double
        Return 1 / MM2AcadUnits(db)
    End Function

End Module
