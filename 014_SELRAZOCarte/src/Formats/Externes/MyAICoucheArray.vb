' A typed ArrayList of MyAICouche layers: the indexer casts stored elements back to MyAICouche,
' and Add takes a MyAICouche, so callers need no casts.
Imports SELRAZO.Data
Namespace Formats.Externes
Public Class MyAICoucheArray
    Inherits ArrayList

    Default Public Overloads Property Item(ByVal Index As Integer) As MyAICouche
        Get
            Return CType(MyBase.Item(Index), MyAICouche)
        End Get
        Set(ByVal Value As MyAICouche)
            MyBase.Item(Index) = Value
        End Set
    End Property
    Public Overloads Sub Add(ByVal AICouche As MyAICouche)
        MyBase.Add(AICouche)
    End Sub
End Class
End Namespace
