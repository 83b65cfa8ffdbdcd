' Exposes numbered calque options with names, W by H thumbnail bitmaps and a setter, plus heights
' and an index found from a Short x.
Namespace Base.Divers
Public Interface ICalque

    Function CalqueNbOption() As Integer
    Function CalqueOptionName(ByVal Index As Integer) As String
    Sub CalqueSetOption(ByVal Index As Integer)
    Function CalqueOptionVignette(ByVal Index As Integer, ByVal W As Short, ByVal H As Short) As Bitmap
    Function CalqueHeight() As Short
    Function CalqueOptionHeight() As Short
    Function CalqueIndexFromX(ByVal x As Short) As Short
End Interface
End Namespace
