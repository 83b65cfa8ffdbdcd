' Declares a contract for indexed options: a count, then per-index name, selection and sized
' thumbnail bitmap, plus heights and an index lookup from an x coordinate.
Namespace Dessin
Public Interface ICalque
    Function CalqueNbOption() As Int32
    Function CalqueOptionName(ByVal Index As Int32) As String
    Sub CalqueSetOption(ByVal Index As Int32)
    Function CalqueOptionVignette(ByVal Index As Int32, ByVal W As Int16, ByVal H As Int16) As Drawing.Bitmap
    Function CalqueHeight() As Int16
    Function CalqueOptionHeight() As Int16
    Function CalqueIndexFromX(ByVal x As Int16) As Int16
End Interface
End Namespace
