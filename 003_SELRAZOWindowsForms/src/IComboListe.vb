''' <summary>
''' Requires implementers to expose a readable and writable LabelTexte string.
''' </summary>
Public Interface IComboListe
    Property LabelTexte As String
End Interface
