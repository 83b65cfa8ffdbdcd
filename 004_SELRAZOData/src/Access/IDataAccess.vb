' Declares the members a data source must expose: connection settings and state, a record cursor,
' table and view listing, SQL execution and storing results into a MyTable. The two events each
' come with a public on-method, so code holding only this interface can still trigger a
' notification.
Namespace Access
    ''' <summary>
    ''' Common contract for a data source: connection settings, table and view listing, SQL requests
    ''' and storing results into a MyTable.
    ''' </summary>
    Public Interface IDataAccess
        ''' <summary>
        ''' A Visual Basic event can only be raised inside the class that declares it, so onInfolog
        ''' is the way other code can raise this one.
        ''' </summary>
        Event Infolog(ByVal Info As String)
        Event AffichePanel(ByVal Index As Short, ByVal Info As String)
        Property Provider() As Declarations.ProviderEnum
        Property Server() As String
        Property Base() As String
        Property User() As String
        Property PassWord() As String
        Property Position() As Integer
        Property ConnectionString() As String
        Property Connected() As Boolean
        Property IsRSActivated() As Boolean
        Property Table() As MyTable
        Property LTables() As List(Of String)
        Function Connexion() As Boolean
        Sub CloseConnexion()
        Sub CloseRecordset()
        Sub MoveNext()
        Sub MoveFirst()
        Sub Move(ByVal n As Integer)
        Sub MoveLast()
        Sub ListeDesTables()
        Sub ListeDesVues()
        Function GetFirstSheetName() As String
        Sub RequeteSql(ByVal StrSQL As String)
        Sub StockRequeteDansTable()
        Sub StockDansTable()
        ''' <summary>
        ''' DBType is typed Object, so each provider can pass its own column type value.
        ''' </summary>
        Function GetTypeVar(ByVal DBType As Object) As Parseur.MyVariable.TypeDeVariable
        Function GetConnectionString() As String
        Function GetProvider() As String
        Sub onInfolog(ByVal Info As String)
        Sub onAffichePanel(ByVal Index As Short, ByVal Info As String)
    End Interface
End Namespace
