' Orders MyForeignKey objects by KeyName without regard to case, through a
' CaseInsensitiveComparer; MyForeignKeys.toArray uses it as its default order, and any other
' object type makes the casts throw.
Namespace Database
Public Class MyDatabaseForeignKeyComparer
    Implements IComparer
    Private ObjectCompare As New CaseInsensitiveComparer

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        '
        ' Compare Order IDatabaseObjet
        '
        Dim Retour As Integer = 0
        Dim P1 As MyForeignKey = CType(x, MyForeignKey)
        Dim P2 As MyForeignKey = CType(y, MyForeignKey)
        Retour = ObjectCompare.Compare(P1.KeyName, P2.KeyName)

        Compare = Retour
    End Function
End Class
End Namespace
