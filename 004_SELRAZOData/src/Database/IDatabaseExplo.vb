' Contract for a database explorer built on a double-buffered tree and a collection of databases.
' Most Refresh methods come in pairs: one overload takes the tree node to update, the other only
' the database, table or view. RefreshCarte rebuilds the tree from the list of opened paths and
' the list of visibility flags returned by the two getters. The on* members react to events
' identified by a path string: table rename or change, activation, opening, adding or closing, and
' check or uncheck.
Namespace Database
    ''' Interface IDatabaseExplo
    Public Interface IDatabaseExplo
        Property Tree() As Selrazo.Windows.Forms.MyTreeViewDoubleBuffer
        Property Databases() As MyDatabases
        Sub Init_Explorateur()
        Sub RefreshBases()
        ''' <summary>
        ''' IsExpand is passed along with the node and the database it shows, so the caller chooses
        ''' whether the refreshed node is expanded.
        ''' </summary>
        Sub RefreshBase(ByVal N As Data.Formes.Database.MyTreeNode, ByVal T As MyDatabase, ByVal IsExpand As Boolean)
        Sub RefreshBase(ByVal DB As MyDatabase)
        Sub RefreshTable(ByVal N As Data.Formes.Database.MyTreeNode, ByVal DT As MyDatabaseTable)
        Sub RefreshTable(ByVal DT As MyDatabaseTable)
        Sub RefreshVue(ByVal N As Data.Formes.Database.MyTreeNode, ByVal V As MyDatabaseVue)
        Sub RefreshVue(ByVal V As MyDatabaseVue)
        Sub onOuvreDonnees(ByVal DT As MyDatabaseTable, ByVal IsTemporaire As Boolean)
        Sub AddBase(ByVal DB As MyDatabase)
        Sub RemoveBase(ByVal DB As MyDatabase)
        Function GetListePathSELRAZOToUpperOpened() As Config.MyStringArray
        Function GetListeIAVisible() As Config.MyBooleanArray
        ''' <summary>
        ''' Takes the lists returned by GetListePathSELRAZOToUpperOpened and GetListeIAVisible.
        ''' </summary>
        Sub RefreshCarte(ByVal ListeOpen As Config.MyStringArray, ByVal ListeVisible As Config.MyBooleanArray)
        Sub RefreshCarte(ByVal N As Data.Formes.Database.MyTreeNode, ByVal ListeOpen As Config.MyStringArray, ByVal ListeVisible As Config.MyBooleanArray)
        Sub onRenameTable(ByVal oldPathMSH As String, ByVal NewPathMSH As String)
        Sub onChangeTable(ByVal PathMSH As String)
        Sub onActiveMSH(ByVal PathMSH As String)
        Sub onOuvreMSH(ByVal PathMSH As String)
        Sub onAjouteMSH(ByVal PathMSH As String)
        Sub onCloseMSH(ByVal PathMSH As String)
        Sub onCheck(ByVal PathSELRAZO As String)
        Sub onUnCheck(ByVal PathSELRAZO As String)
    End Interface

End Namespace
