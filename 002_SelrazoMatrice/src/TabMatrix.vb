''' <summary>
''' Pairs a matrix with a name string.
''' </summary>
Public Structure TabMatrix
    Public Mat As ClasseMatrice
    Public Nom As String
End Structure
