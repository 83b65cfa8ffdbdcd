' Exposes a numbered list of options, each with a name and a W-by-H Bitmap thumbnail, plus heights
' and a mapping from a Short x to an index.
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
