' Converts lengths between the metre and twelve other units, and applies those conversions to
' single values and to the X and Y of points. Each unit has one metre-per-unit constant and a pair
' of functions that divide or multiply by it. Four methods pick a pair from an
' IProjection.UniteLongueur value: ConversionDistancesEntree and ConversionDistancesToMetres
' convert into metres, while ConversionDistancesSortie and ConversionDistancesFromMetres convert
' out of metres. No function converts directly between two non-metre units, so that takes a To
' call followed by a From call. Every member is Shared and no state is kept.
Namespace GeoProjections
''' <summary>
''' Length conversions through the metre. Each constant is metres per unit, so Metre2X divides and
''' X2Metre multiplies. Metre2Kilometre(2500) gives 2.5.
''' </summary>
Public Class MyDISTANCE
    ''' <summary>
    ''' 0.001, 0.01 and 0.1 are not exact in binary, so dividing by them can differ in the last
    ''' digit from multiplying by 1000, 100 or 10.
    ''' </summary>
    Public Const MM As Double = 0.001
    Public Const CM As Double = 0.01
    Public Const DM As Double = 0.1
    ''' <summary>
    ''' DECAM, HM and KM are whole numbers and are stored exactly. Scaling by them can still round
    ''' the result, because a value such as 1/1000 has no exact binary form.
    ''' </summary>
    Public Const DECAM As Double = 10.0
    Public Const HM As Double = 100.0
    Public Const KM As Double = 1000.0
    ''' <summary>
    ''' These follow the international yard of 0.9144 m. A mile is 1760 yards (1609.344 m), a
    ''' furlong is 220 yards (201.168 m), a foot is a third of a yard and an inch a twelfth of a
    ''' foot.
    ''' </summary>
    Public Const MILE As Double = 1609.344
    ''' <summary>
    ''' In exact arithmetic, YARD is 3 × PIED and PIED is 12 × POUCE. The stored doubles may not
    ''' multiply out to each other exactly, so going through feet instead of yards can differ in the
    ''' last digit.
    ''' </summary>
    Public Const YARD As Double = 0.9144
    Public Const PIED As Double = 0.3048
    Public Const POUCE As Double = 0.0254
    ''' <summary>
    ''' FURLONG is 220 × YARD, so Metre2Furlong(1609.344) gives 8, one mile, up to rounding.
    ''' </summary>
    Public Const FURLONG As Double = 201.168
    ''' <summary>
    ''' International nautical mile, exactly 1852 m.
    ''' </summary>
    Public Const MNAUTIQUE As Double = 1852.0
#Region "Distances"
    ''' <summary>
    ''' Every divisor below is a nonzero constant, so no division by zero can occur. NaN and
    ''' infinity pass straight through. Because Double arithmetic does not throw, a multiplier
    ''' applied near Double.MaxValue gives Infinity instead of an error.
    ''' </summary>
    Public Shared Function Metre2Kilometre(ByVal x As Double) As Double
        Return x / KM
    End Function

    Public Shared Function Kilometre2Metre(ByVal x As Double) As Double
        Return x * KM
    End Function

    Public Shared Function Metre2Hectometre(ByVal x As Double) As Double
        Return x / HM
    End Function

    Public Shared Function Hectometre2Metre(ByVal x As Double) As Double
        Return x * HM
    End Function

    Public Shared Function Metre2Decametre(ByVal x As Double) As Double
        Return x / DECAM
    End Function

    Public Shared Function Decametre2Metre(ByVal x As Double) As Double
        Return x * DECAM
    End Function

    Public Shared Function Metre2Decimetre(ByVal x As Double) As Double
        Return x / DM
    End Function

    Public Shared Function Decimetre2Metre(ByVal x As Double) As Double
        Return x * DM
    End Function

    Public Shared Function Metre2Centimetre(ByVal x As Double) As Double
        Return x / CM
    End Function

    Public Shared Function Centimetre2Metre(ByVal x As Double) As Double
        Return x * CM
    End Function

    Public Shared Function Metre2Millimetre(ByVal x As Double) As Double
        Return x / MM
    End Function

    Public Shared Function Millimetre2Metre(ByVal x As Double) As Double
        Return x * MM
    End Function

    ''' <summary>
    ''' Metre2Mile(1609.344) gives 1, and Metre2Mile(1000) gives about 0.6214.
    ''' </summary>
    Public Shared Function Metre2Mile(ByVal x As Double) As Double
        Return x / MILE
    End Function

    Public Shared Function Mile2Metre(ByVal x As Double) As Double
        Return x * MILE
    End Function

    Public Shared Function Metre2Yard(ByVal x As Double) As Double
        Return x / YARD
    End Function

    Public Shared Function Yard2Metre(ByVal x As Double) As Double
        Return x * YARD
    End Function

    Public Shared Function Metre2Pied(ByVal x As Double) As Double
        Return x / PIED
    End Function

    Public Shared Function Pied2Metre(ByVal x As Double) As Double
        Return x * PIED
    End Function

    ''' <summary>
    ''' Metre2Pouce(0.3048) gives 12, one foot in inches, up to rounding.
    ''' </summary>
    Public Shared Function Metre2Pouce(ByVal x As Double) As Double
        Return x / POUCE
    End Function

    Public Shared Function Pouce2Metre(ByVal x As Double) As Double
        Return x * POUCE
    End Function

    Public Shared Function Metre2Furlong(ByVal x As Double) As Double
        Return x / FURLONG
    End Function

    Public Shared Function Furlong2Metre(ByVal x As Double) As Double
        Return x * FURLONG
    End Function

    ''' <summary>
    ''' Metre2MilleNautique(3704) gives 2.
    ''' </summary>
    Public Shared Function Metre2MilleNautique(ByVal x As Double) As Double
        Return x / MNAUTIQUE
    End Function

    Public Shared Function MilleNautique2Metre(ByVal x As Double) As Double
        Return x * MNAUTIQUE
    End Function

#End Region

    ''' <summary>
    ''' Scales X and Y to metres. Z is copied as is, so heights are never converted here. Units not
    ''' in the Select leave X and Y unchanged.
    ''' </summary>
    Public Shared Function ConversionDistancesEntree(ByVal EN As MyTriPoint, ByVal Unite As IProjection.UniteLongueur) As MyTriPoint
        ' The locals start from EN's X and Y. A unit with no Case below therefore returns them
        ' unchanged.
        Dim x As Double
        Dim y As Double

        x = EN.X
        y = EN.Y

        ' Each Case scales X and Y by the same factor, so both axes end up in metres. With
        ' KILOMETRES, the point (2.5, 0.75, 120) becomes (2500, 750, 120).
        Select Case Unite
            Case IProjection.UniteLongueur.KILOMETRES
                x = Kilometre2Metre(x)
                y = Kilometre2Metre(y)

            Case IProjection.UniteLongueur.HECTOMETRES
                x = Hectometre2Metre(x)
                y = Hectometre2Metre(y)

            Case IProjection.UniteLongueur.DECAMETRES
                x = Decametre2Metre(x)
                y = Decametre2Metre(y)

            Case IProjection.UniteLongueur.DECIMETRES
                x = Decimetre2Metre(x)
                y = Decimetre2Metre(y)

            Case IProjection.UniteLongueur.CENTIMETRES
                x = Centimetre2Metre(x)
                y = Centimetre2Metre(y)

            Case IProjection.UniteLongueur.MILLIMETRES
                x = Millimetre2Metre(x)
                y = Millimetre2Metre(y)

            Case IProjection.UniteLongueur.MILES
                x = Mile2Metre(x)
                y = Mile2Metre(y)

            Case IProjection.UniteLongueur.YARDS
                x = Yard2Metre(x)
                y = Yard2Metre(y)

            Case IProjection.UniteLongueur.PIEDS
                x = Pied2Metre(x)
                y = Pied2Metre(y)

            Case IProjection.UniteLongueur.POUCES
                x = Pouce2Metre(x)
                y = Pouce2Metre(y)

            Case IProjection.UniteLongueur.FURLONGS
                x = Furlong2Metre(x)
                y = Furlong2Metre(y)

            Case IProjection.UniteLongueur.MILLES_NAUTIQUES
                x = MilleNautique2Metre(x)
                y = MilleNautique2Metre(y)
        End Select
        ' A new point is built from the scaled X and Y and EN's own Z. No member of EN is assigned
        ' here.
        Return New MyTriPoint(x, y, EN.Z)
    End Function

    ''' <summary>
    ''' Reverse of ConversionDistancesEntree: X and Y go from metres to the given unit and Z is
    ''' untouched. A unit must appear in both methods, or a round trip mixes units.
    ''' </summary>
    Public Shared Function ConversionDistancesSortie(ByVal EN As MyTriPoint, ByVal Unite As IProjection.UniteLongueur) As MyTriPoint
        Dim x As Double
        Dim y As Double

        ' The locals start from EN's X and Y. A unit with no Case below therefore returns them
        ' unchanged, the same rule as in the input direction.
        x = EN.X
        y = EN.Y

        ' Each Case divides X and Y by the same constant. With MILLES_NAUTIQUES, the point (1852,
        ' 3704, 10) in metres becomes (1, 2, 10).
        Select Case Unite
            Case IProjection.UniteLongueur.KILOMETRES
                x = Metre2Kilometre(x)
                y = Metre2Kilometre(y)

            Case IProjection.UniteLongueur.HECTOMETRES
                x = Metre2Hectometre(x)
                y = Metre2Hectometre(y)

            Case IProjection.UniteLongueur.DECAMETRES
                x = Metre2Decametre(x)
                y = Metre2Decametre(y)

            Case IProjection.UniteLongueur.DECIMETRES
                x = Metre2Decimetre(x)
                y = Metre2Decimetre(y)

            Case IProjection.UniteLongueur.CENTIMETRES
                x = Metre2Centimetre(x)
                y = Metre2Centimetre(y)

            Case IProjection.UniteLongueur.MILLIMETRES
                x = Metre2Millimetre(x)
                y = Metre2Millimetre(y)

            Case IProjection.UniteLongueur.MILES
                x = Metre2Mile(x)
                y = Metre2Mile(y)

            Case IProjection.UniteLongueur.YARDS
                x = Metre2Yard(x)
                y = Metre2Yard(y)

            Case IProjection.UniteLongueur.PIEDS
                x = Metre2Pied(x)
                y = Metre2Pied(y)

            Case IProjection.UniteLongueur.POUCES
                x = Metre2Pouce(x)
                y = Metre2Pouce(y)

            Case IProjection.UniteLongueur.FURLONGS
                x = Metre2Furlong(x)
                y = Metre2Furlong(y)

            Case IProjection.UniteLongueur.MILLES_NAUTIQUES
                x = Metre2MilleNautique(x)
                y = Metre2MilleNautique(y)

        End Select

        ' As on input, Z is copied from EN unchanged. The result is a new point, and EN's members
        ' are not assigned.
        Return New MyTriPoint(x, y, EN.Z)
    End Function


    ''' <summary>
    ''' Single-value form of ConversionDistancesSortie. Its unit list must stay in step with that
    ''' method and with ConversionDistancesToMetres.
    ''' </summary>
    Public Shared Function ConversionDistancesFromMetres(ByVal EN As Double, ByVal Unite As IProjection.UniteLongueur) As Double
        Dim x As Double

        ' A unit with no Case leaves x as EN, so the value is returned as given, still in metres.
        x = EN

        ' With KILOMETRES, 5000 gives 5. With PIEDS, 0.9144 gives 3 up to rounding.
        Select Case Unite
            Case IProjection.UniteLongueur.KILOMETRES
                x = Metre2Kilometre(x)

            Case IProjection.UniteLongueur.HECTOMETRES
                x = Metre2Hectometre(x)

            Case IProjection.UniteLongueur.DECAMETRES
                x = Metre2Decametre(x)

            Case IProjection.UniteLongueur.DECIMETRES
                x = Metre2Decimetre(x)

            Case IProjection.UniteLongueur.CENTIMETRES
                x = Metre2Centimetre(x)

            Case IProjection.UniteLongueur.MILLIMETRES
                x = Metre2Millimetre(x)

            Case IProjection.UniteLongueur.MILES
                x = Metre2Mile(x)

            Case IProjection.UniteLongueur.YARDS
                x = Metre2Yard(x)

            Case IProjection.UniteLongueur.PIEDS
                x = Metre2Pied(x)

            Case IProjection.UniteLongueur.POUCES
                x = Metre2Pouce(x)

            Case IProjection.UniteLongueur.FURLONGS
                x = Metre2Furlong(x)

            Case IProjection.UniteLongueur.MILLES_NAUTIQUES
                x = Metre2MilleNautique(x)

        End Select

        ' Feeding this result to ConversionDistancesToMetres with the same unit gives back EN, up
        ' to last-digit rounding.
        Return x
    End Function

    ''' <summary>
    ''' Single-value form of ConversionDistancesEntree. For example, 3 PIEDS gives 0.9144 m, one
    ''' yard, up to rounding.
    ''' </summary>
    Public Shared Function ConversionDistancesToMetres(ByVal EN As Double, ByVal Unite As IProjection.UniteLongueur) As Double
        Dim x As Double

        ' A unit with no Case leaves x as EN, so the value is treated as already being in metres.
        x = EN

        ' With MILES, 2 gives 3218.688. With CENTIMETRES, 250 gives 2.5 up to rounding, since CM
        ' is not exact in binary.
        Select Case Unite
            Case IProjection.UniteLongueur.KILOMETRES
                x = Kilometre2Metre(x)

            Case IProjection.UniteLongueur.HECTOMETRES
                x = Hectometre2Metre(x)

            Case IProjection.UniteLongueur.DECAMETRES
                x = Decametre2Metre(x)

            Case IProjection.UniteLongueur.DECIMETRES
                x = Decimetre2Metre(x)

            Case IProjection.UniteLongueur.CENTIMETRES
                x = Centimetre2Metre(x)

            Case IProjection.UniteLongueur.MILLIMETRES
                x = Millimetre2Metre(x)

            Case IProjection.UniteLongueur.MILES
                x = Mile2Metre(x)

            Case IProjection.UniteLongueur.YARDS
                x = Yard2Metre(x)

            Case IProjection.UniteLongueur.PIEDS
                x = Pied2Metre(x)

            Case IProjection.UniteLongueur.POUCES
                x = Pouce2Metre(x)

            Case IProjection.UniteLongueur.FURLONGS
                x = Furlong2Metre(x)

            Case IProjection.UniteLongueur.MILLES_NAUTIQUES
                x = MilleNautique2Metre(x)

        End Select

        ' This is the input side of a unit-to-unit conversion. For example, 1 MILES gives 1609.344
        ' here, and passing that to ConversionDistancesFromMetres with FURLONGS gives 8.
        Return x
    End Function

End Class
End Namespace
