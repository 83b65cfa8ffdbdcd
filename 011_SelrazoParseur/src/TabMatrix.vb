''' <summary>
''' Pairs a matrix instance with a name string.
''' </summary>
Public Structure TabMatrix
    Public Mat As Matrice.ClasseMatrice
    Public Nom As String
End Structure 'TabMatrix
