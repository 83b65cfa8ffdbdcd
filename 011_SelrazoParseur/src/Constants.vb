Public Module Constants
    ''' <summary>
    ''' Multiply radians by the first factor to get degrees, and degrees by the second.
    ''' </summary>
    Public Const RADIANS_TO_DEGREE_CONVERSION_FACTOR As Double = 180.0 / Math.PI ' = 57.295779513082320876798154814105
    Public Const DEGREE_TO_RADIANS_CONVERSION_FACTOR As Double = Math.PI / 180.0 ' = 0.01745329251994329576923690768489

    Public Const MathPI As Double = Math.PI
    Public Const MathPI_Sur_2 As Double = Math.PI / 2.0
    ''' <summary>
    ''' Tolerance of the projection formulas: a value closer than this to a limit (a pole, the
    ''' origin) is taken as on it.
    ''' </summary>
    Public Const EPSLN As Double = 0.0000000001

End Module
