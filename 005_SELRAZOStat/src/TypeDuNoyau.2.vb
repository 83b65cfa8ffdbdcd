''' <summary>
''' Names two choices, parabolic and Gaussian, numbered from 1, so an uninitialized value (zero)
''' matches neither.
''' </summary>
Public Enum TypeDuNoyau
    Parabolique = 1
    Gaussien = 2
End  Enum
