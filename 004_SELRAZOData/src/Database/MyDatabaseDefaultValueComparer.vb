' Orders MyDefaultValue objects by KeyName without regard to case, through a
' CaseInsensitiveComparer, so that default-value lists sort by name; any other object type makes
' the CType casts throw.
Namespace Database
Public Class MyDatabaseDefaultValueComparer
    Implements IComparer
    Private ObjectCompare As New CaseInsensitiveComparer

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        '
        ' Compare Order IDatabaseObjet
        '
        Dim Retour As Integer = 0
        Dim P1 As MyDefaultValue = CType(x, MyDefaultValue)
        Dim P2 As MyDefaultValue = CType(y, MyDefaultValue)
        Retour = ObjectCompare.Compare(P1.KeyName, P2.KeyName)

        Compare = Retour
    End Function
End Class
End Namespace
