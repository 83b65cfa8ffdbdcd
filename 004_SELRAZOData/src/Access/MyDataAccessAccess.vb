Namespace Access
    ''' <summary>
    ''' Accès aux bases Access (.mdb, .accdb) par OLE DB (ACE).
    ''' </summary>
    Public Class MyDataAccessAccess
        Inherits MyDataAccessGeneric

        Public Sub New()
            Provider = Declarations.ProviderEnum.ACCESS
        End Sub
    End Class
End Namespace
