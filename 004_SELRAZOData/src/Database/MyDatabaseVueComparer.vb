' Orders MyDatabaseVue objects by KeyName, ignoring case, for sorting in toArray. Passing any
' other object type makes the CType casts throw.
Namespace Database
Public Class MyDatabaseVueComparer
    Implements System.Collections.IComparer

    Private ObjectCompare As New System.Collections.CaseInsensitiveComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        ' Comparaison de deux éléments
        Dim Res As Integer = 0
        Dim Source As MyDatabaseVue = CType(x, MyDatabaseVue)
        Dim Destination As MyDatabaseVue = CType(y, MyDatabaseVue)
        Res = ObjectCompare.Compare(Source.KeyName, Destination.KeyName)
        Return Res
    End Function

End Class
End Namespace
