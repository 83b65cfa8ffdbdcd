' A Hashtable whose default indexer and Add take string keys and MyRectangleF values, casting on
' read. The other Hashtable members stay untyped.
Imports Selrazo.Parseur.GeoProjections

Namespace Base.Regroupement
Friend Class HashtableMyRectangleF
    Inherits Hashtable

    Default Public Shadows Property Item(ByVal Cle As String) As MyRectangleF
        Get
            Return CType(MyBase.Item(Cle), MyRectangleF)
        End Get
        Set(ByVal value As MyRectangleF)
            MyBase.Item(Cle) = value
        End Set
    End Property

    Public Overloads Sub Add(ByVal Cle As String, ByVal R As MyRectangleF)
        MyBase.Add(Cle, R)
    End Sub

End Class
End Namespace
