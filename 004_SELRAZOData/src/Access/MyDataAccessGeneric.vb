' Reaches OLE DB sources through System.Data.OleDb with one connection string built from
' GetProvider and Base. Connexion only checks that a connection opens. RequeteSql fills dt through
' a data adapter, and ListeDesTables reads table names from the provider's schema. Each of these
' opens its own short-lived connection. MyDataAccessAccess only sets Provider, which makes
' GetProvider choose ACE.
Imports System.Data.OleDb

Namespace Access
    ''' <summary>
    ''' Accès OLE DB pour les fournisseurs sans classe propre (SAS...) : la connexion se fait avec
    ''' le fournisseur que donne GetProvider et Base comme source de données.
    ''' </summary>
    Public Class MyDataAccessGeneric
        Inherits MyDataAccessDBase

        Private mProv As Declarations.ProviderEnum = Declarations.ProviderEnum.SAS

        Public Overrides Property Provider() As Declarations.ProviderEnum
            Get
                Return mProv
            End Get
            Set(ByVal value As Declarations.ProviderEnum)
                mProv = value
            End Set
        End Property

        Public Overrides Function GetProvider() As String
            ' Every provider other than SAS gets the ACE provider name.
            If Provider = Declarations.ProviderEnum.SAS Then Return "SAS.LocalProvider.1"
            Return "Microsoft.ACE.OLEDB.12.0"
        End Function

        Public Overrides Function GetConnectionString() As String
            ' The string is built once and cached in ConnexionStr, so setting Provider or Base
            ' afterwards leaves it unchanged.
            If ConnexionStr = "" Then ConnexionStr = "Provider=" & GetProvider() & ";Data Source=" & Base
            Return ConnexionStr
        End Function

        Public Overrides Function Connexion() As Boolean
            Try
                Using C As New OleDbConnection(GetConnectionString())
                    C.Open()
                End Using
            Catch ex As Exception
                onInfolog("ERREUR:" & vbTab & "Probleme de connexion à la base: " & Base)
                onInfolog("ERREUR:" & vbTab & ex.Message)
                Return False
            End Try
            Connected = True
            onInfolog("NOTE:" & vbTab & "Connexion établie sur: " & Base)
            Return True
        End Function

        Public Overrides Sub RequeteSql(ByVal StrSQL As String)
            ' A new DataTable is made on each call, so dt is never Nothing here. After a failed
            ' Fill, only IsRSActivated shows that the result is not usable.
            dt = New DataTable
            Try
                Using A As New OleDbDataAdapter(StrSQL, GetConnectionString())
                    A.Fill(dt)
                End Using
            Catch ex As Exception
                onInfolog("ERREUR:" & vbTab & ex.Message)
                IsRSActivated = False
                Exit Sub
            End Try
            IsRSActivated = True
        End Sub

        Public Overrides Sub ListeDesTables()
            LTables = New List(Of String)
            Try
                Using C As New OleDbConnection(GetConnectionString())
                    C.Open()
                    ' With no restrictions, the schema lists every kind of table the provider
                    ' reports, not only user tables.
                    For Each R As DataRow In C.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing).Rows
                        LTables.Add(R("TABLE_NAME").ToString)
                    Next
                End Using
            Catch ex As Exception
                ' On failure, LTables keeps whatever names were read before the error.
                onInfolog("ERREUR:" & vbTab & ex.Message)
            End Try
            IsRSActivated = False
        End Sub
    End Class
End Namespace
