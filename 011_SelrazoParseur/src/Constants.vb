Public Module Constants
    ''' <summary>
    ''' Multiply radians by the first factor to get degrees, and degrees by the second.
    ''' </summary>
    Public Const RADIANS_TO_DEGREE_CONVERSION_FACTOR As Double = 180.0 / Math.PI ' = 57.295779513082320876798154814105
    Public Const DEGREE_TO_RADIANS_CONVERSION_FACTOR As Double = Math.PI / 180.0 ' = 0.01745329251994329576923690768489

End Module
