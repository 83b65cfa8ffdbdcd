''' <summary>
''' Lists the two kernel choices; Parabolique is set to 1, so Gaussien is 2, and an unset value of 0
''' matches neither member.
''' </summary>
Public Enum TypeDuNoyau
    Parabolique = 1
    Gaussien
End Enum
