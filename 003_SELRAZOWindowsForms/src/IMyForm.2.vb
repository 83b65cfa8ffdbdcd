''' <summary>
''' Contract for a form that carries an image given as a string.
''' </summary>
Public Interface IMyForm
    Property ImageString As String
End Interface
