' Keeps a database's saved queries in memory, keyed by integer ID, and mirrors them to one system
' file under the database's path. Constructing the collection immediately loads that file: each
' row becomes a MyDatabaseRequete, provided its referenced table exists in the parent database.
' SaveSystemFile writes every query back through a temporary file and then signals a change to the
' parent. Each query expands its SQL by substituting caller-supplied variables before handing it
' to a ClasseProcDATABASE for execution, with compile notifications relayed back to the owning
' database.
Imports Selrazo.Parseur
Imports Selrazo.Config
Imports Selrazo.Config.Fonctions
Imports Selrazo.Editeur
Imports System.IO

Namespace Database

    Public Class MyDatabaseRequetes
        Inherits DictionaryBase

        ''' <summary>
        ''' Parent database, used for the file path, table lookups while loading and relaying error
        ''' and change notifications.
        ''' </summary>
        Private oDB As MyDatabase

        Public Sub New(ByVal Parent As MyDatabase)
            oDB = Parent
            ' Loading runs during construction, so the parent must already expose its Path and
            ' tables.
            Open()
        End Sub

        Default Public Overloads Property Item(ByVal ID As Integer) As MyDatabaseRequete
            Get
                Try
                    ' Any failure in the lookup is swallowed, and the getter then returns Nothing.
                    Return Dictionary.Item(ID)
                Catch ex As Exception
                End Try
            End Get
            Set(ByVal Value As MyDatabaseRequete)
                Dictionary.Item(ID) = Value
            End Set
        End Property

        Default Public Overloads Property Item(ByVal KeyName As String) As MyDatabaseRequete
            Get
                ' Linear scan with a case-insensitive name match; when no entry matches, the loop
                ' ends and the getter returns Nothing.
                For Each de As DictionaryEntry In Dictionary
                    Dim t As MyDatabaseRequete
                    t = Me.Item(de.Key)
                    If t.KeyName.ToUpper = KeyName.ToUpper Then
                        Return t
                    End If
                Next
            End Get
            Set(ByVal Value As MyDatabaseRequete)
                ' Replaces only the first entry whose name matches, keeping its ID key; when no
                ' name matches, nothing is added.
                For Each de As DictionaryEntry In Dictionary
                    Dim t As MyDatabaseRequete
                    t = Me.Item(de.Key)
                    If t.KeyName.ToUpper = KeyName.ToUpper Then
                        Dictionary.Item(de.Key) = Value
                        Exit For
                    End If
                Next
            End Set
        End Property

        Public Sub Add(ByVal ID As Integer, ByVal P As MyDatabaseRequete)
            ' The underlying dictionary throws if the ID is already present.
            Dictionary.Add(ID, P)
        End Sub

        Public Sub Add(ByVal Parent As MyDatabase, ByVal ID As Integer, ByVal KeyName As String, ByVal Table_ID As Integer, ByVal SQL As String)
            Dim oGR As New MyDatabaseRequete(Parent, ID, KeyName, Table_ID, SQL)
            Me.Add(ID, oGR)
        End Sub

        ''' <summary>
        ''' Tries suffixes 1, 2, … until the name is unused; with "Requete CLIENTS_1" present and
        ''' TableName "clients", the result is "Requete CLIENTS_2".
        ''' </summary>
        Public Function GetFreeKeyName(ByVal TableName As String) As String
            Dim i As Integer = 1
            While KeyNameExiste("Requete " & TableName.ToUpper & "_" & i.ToString)
                i += 1
            End While
            Return "Requete " & TableName.ToUpper & "_" & i.ToString
        End Function

        ''' <summary>
        ''' The comparison ignores case, so "requete a_1" and "Requete A_1" count as the same name.
        ''' </summary>
        Public Function KeyNameExiste(ByVal KeyName As String) As Boolean
            For Each de As DictionaryEntry In Dictionary
                Dim t As MyDatabaseRequete
                t = Me.Item(de.Key)
                If t.KeyName.ToUpper = KeyName.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Function

        Public Function KeyExiste(ByVal ID As Integer) As Boolean
            Return Dictionary.Contains(ID)
        End Function

        ''' <summary>
        ''' Removing an absent ID is a no-op.
        ''' </summary>
        Public Sub Remove(ByVal ID As Integer)
            If Dictionary.Contains(ID) Then
                Dictionary.Remove(ID)
            End If
        End Sub

        ''' <summary>
        ''' Returns the smallest positive integer not yet used as a key; with keys 1, 2 and 4, it
        ''' returns 3.
        ''' </summary>
        Friend Function GetFreeID() As Integer
            Dim Trouve As Boolean = False
            Dim T As Integer = 1
            While Not Trouve
                If Not Dictionary.Contains(T) Then
                    Return T
                End If
                T += 1
            End While
            Return -1
        End Function

        ''' <summary>
        ''' Copies the queries into a list, sorts it with the given comparer, and returns a new list
        ''' holding them in that order.
        ''' </summary>
        Function toArray(ByVal Comparer As System.Collections.IComparer) As System.Collections.ArrayList
            Dim L As New ArrayList
            For Each de As DictionaryEntry In Dictionary
                Dim t As MyDatabaseRequete
                t = de.Value
                L.Add(t)
            Next
            L.Sort(Comparer)
            Dim L2 As New ArrayList
            For i As Integer = 0 To L.Count - 1
                L2.Add(L(i))
            Next
            Return L2
        End Function

        Function toArray() As System.Collections.ArrayList
            ' Default ordering is by KeyName, ignoring case.
            Return Me.toArray(New MyDatabaseRequeteComparer)
        End Function

#Region "Routines fichiers"

        Sub Open()
            OpenDatabaseRequetes()
        End Sub

        Private Sub OpenDatabaseRequetes()
            ' Clears first, so reopening replaces the current contents rather than merging with
            ' them.
            Me.Clear()
            Dim T As New MyTable
            T.Fichier = FichierREQUETES
            Try
                ' Each row gives ID, name, table ID and SQL in the column order set by
                ' GetStructure.
                For i As Integer = 1 To T.N
                    Dim SLine() As String = T.RecupLigneTexte(i)
                    Dim _ID As String = SLine(0)
                    Dim _KeyName As String = SLine(1)
                    Dim _TABLE_ID As String = SLine(2)
                    Dim _SQL As String = SLine(3)
                    ' A row is kept only when both IDs are numeric and the name and SQL are
                    ' non-empty; otherwise it is reported and skipped.
                    If IsNumeric(_ID) And IsNumeric(_TABLE_ID) And _
                        _KeyName <> "" And _
                        _SQL <> "" Then
                        If Not Dictionary.Contains(CInt(_ID)) Then
                            ' The table ID is resolved to a name through the parent, so queries
                            ' whose table is missing are reported and not loaded.
                            If oDB.TableExiste(oDB.GetTableNameByID(CType(_TABLE_ID, Integer))) Then
                                Dim O As New MyDatabaseRequete(oDB, CInt(_ID), _KeyName, CInt(_TABLE_ID), _SQL)
                                Dictionary.Add(CType(_ID, Integer), O)
                            Else
                                onMessageErreur("Problème dans la table système REQUETES: Ligne " & i.ToString & ", ID = " & _ID & ". TABLE_ID = " & _TABLE_ID & " est introuvable.")
                            End If
                        Else
                            ' Only the first row with a given ID is kept; later duplicates are
                            ' reported.
                            onMessageErreur("Problème dans la table système REQUETES: Ligne " & i.ToString & ", ID = " & _ID & " en doublon")
                        End If
                    Else
                        onMessageErreur("Problème dans la table système REQUETES: Ligne " & i.ToString & ", ID = " & _ID)
                    End If
                Next
            Catch ex As Exception
            End Try
            ' Any exception inside the loop silently ends loading and keeps only the rows read so
            ' far, but the table is still closed.
            T.CloseTable()
        End Sub

        Public ReadOnly Property FichierREQUETES() As String
            Get
                Return oDB.Path & "\SelrazoDB.Requetes.selrazo"
            End Get
        End Property

        Friend Sub SaveSystemFile()
            Dim TF As New MyTable
            ' Writing goes to a separate temporary file first, so the real file is touched only by
            ' the copy step once every row has been written.
            TF.NouveauFichier = GetFreeFile("TEMP", "_Requetes", ".selrazo")
            Dim VS As MyVariables
            VS = GetStructure()
            TF.InitTab(VS)
            Try
                Dim SS(3) As String
                Dim L As ArrayList
                ' The array order written here matches the column order of GetStructure.
                L = Me.toArray(New MyIDatabaseComparer)
                For i As Integer = 0 To L.Count - 1
                    Dim Requete As MyDatabaseRequete
                    Requete = CType(L.Item(i), MyDatabaseRequete)
                    SS(0) = Requete.ID_OBJECT.ToString
                    SS(1) = Requete.KeyName
                    SS(2) = Requete.TABLE_ID.ToString
                    SS(3) = Requete.SQL
                    VS.SetValues(SS)
                    TF.RempliTab(VS, False)
                Next
                TF.RempliFin()
                TF.CloseTable()
                ' Overwrites the system file, then removes the temporary one and notifies the
                ' parent of the change.
                File.Copy(TF.Fichier, FichierREQUETES, True)
                File.Delete(TF.Fichier)
                Me.oDB.onChange()
            Catch ex As Exception
                ' On failure the temporary file is closed and deleted and the error is reported.
                TF.RempliFin()
                TF.CloseTable()
                File.Delete(TF.Fichier)
                onMessageErreur("Problème lors de l'enregistrement de la table système REQUETES: " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Defines the four columns of the system file; their order must match both the SS array in
        ''' SaveSystemFile and the SLine indices in OpenDatabaseRequetes.
        ''' </summary>
        Shared Function GetStructure() As MyVariables
            Dim VS As New MyVariables
            VS.Add("REQ_ID", MyVariable.TypeDeVariable.Numeric, "0", "")
            VS.Add("REQ_NAME", MyVariable.TypeDeVariable.C, "", "", 256)
            VS.Add("TABLE_ID", MyVariable.TypeDeVariable.Numeric, "0", "")
            VS.Add("SQL", MyVariable.TypeDeVariable.C, "", "", 1024)
            Return VS
        End Function

#End Region

#Region "Events"

        Friend Sub onMessageErreur(ByVal msg As String)
            oDB.onMessageErreur(msg)
        End Sub

        Friend Sub onChange()
            oDB.onChange()
        End Sub

#End Region

    End Class

    Public Class MyDatabaseRequete
        Implements IDatabaseObject

        Private oDB As MyDatabase

        ''' <summary>
        ''' Always set to Requete by the constructor.
        ''' </summary>
        Private mTypeDBObjet As IDatabaseObject.TypeDatabaseObjet
        Private mID As Integer
        Private mTABLE_ID As Integer
        Private mKeyName As String
        Private mSQL As String

        Public Sub New(ByVal Parent As MyDatabase, _
        ByVal ID As Integer, _
        ByVal KeyName As String, _
        ByVal Table_ID As Integer, _
        ByVal SQL As String)
            oDB = Parent
            mID = ID
            mTABLE_ID = Table_ID
            mKeyName = KeyName
            mSQL = SQL
            mTypeDBObjet = IDatabaseObject.TypeDatabaseObjet.Requete
        End Sub

        Public ReadOnly Property TABLE_ID() As Integer
            Get
                Return mTABLE_ID
            End Get
        End Property

        Public Property KeyName() As String
            Get
                Return mKeyName
            End Get
            Set(ByVal Value As String)
                mKeyName = Value
            End Set
        End Property

        Public Property SQL() As String
            Get
                Return mSQL
            End Get
            Set(ByVal Value As String)
                mSQL = Value
            End Set
        End Property

        Public ReadOnly Property DataBase() As MyDatabase
            Get
                Return oDB
            End Get
        End Property

        ''' <summary>
        ''' DB is the database the query runs against and can differ from the owner held in oDB;
        ''' compile events are still forwarded to the owner.
        ''' </summary>
        Public Function ExecuteQueury(ByVal DB As MyDatabase, _
        ByVal VS As MyVariables) As MyDatabaseTable
            Dim Proc As New ClasseProcDATABASE
            Proc.Database = DB
            AddHandler Proc.Compile, AddressOf onCompile
            Try
                Dim Requete As String
                Requete = GetRequete(VS)
                ' A single trailing semicolon is stripped before execution.
                If Requete.EndsWith(";") Then
                    Requete = Requete.Substring(0, Requete.Length - 1)
                End If
                Return Proc.ExecuteQueury(Requete)
            Catch ex As Exception
                ' Any failure during substitution or execution yields Nothing instead of an
                ' exception.
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Each variable replaces its "&amp;Name" marker in the cleaned SQL, and the value decides
        ''' the form of the replacement.
        ''' </summary>
        Private Function GetRequete(ByVal VS As MyVariables) As String
            Dim SQL As String = Me.mSQL
            SQL = NettoyeCode(SQL)
            For i As Integer = 0 To VS.Count - 1
                Dim V As MyVariable
                V = VS.Item(i)
                ' A missing value becomes an empty string, so a text variable then substitutes ''.
                If V.Valeur = Nothing Then V.Valeur = ""
                ' A value starting with "(" is treated as a list: "ID = &CODE" with "(1,2)" first
                ' becomes "ID =&CODE" and then "ID  in (1,2)", which NettoyeCode cleans again.
                If V.Valeur.StartsWith("(") Then
                    SQL = MyEditeurFonctions.ReplaceChaineCase(SQL, "= &", "=&")
                    SQL = MyEditeurFonctions.ReplaceChaineCase(SQL, "=&" & VS.Item(i).Nom, " in " & VS.Item(i).Valeur)
                    SQL = NettoyeCode(SQL)
                Else
                    ' Numeric values are inserted as-is, so "&QTE" with value 5 becomes 5.
                    If MyVariable.IsTypeNumeric(V.mType) Then
                        SQL = MyEditeurFonctions.ReplaceChaineCase(SQL, "&" & VS.Item(i).Nom, VS.Item(i).Valeur)
                    Else
                        ' Text values are quoted unless they already start with a quote: "&NOM"
                        ' with Dupont becomes 'Dupont', while 'Dupont' is inserted unchanged.
                        If Not VS.Item(i).Valeur.StartsWith("'") Then
                            SQL = MyEditeurFonctions.ReplaceChaineCase(SQL, "&" & VS.Item(i).Nom, "'" & VS.Item(i).Valeur & "'")
                        Else
                            SQL = MyEditeurFonctions.ReplaceChaineCase(SQL, "&" & VS.Item(i).Nom, VS.Item(i).Valeur)
                        End If
                    End If
                End If
            Next
            Return SQL
        End Function

#Region "Implémentation"

        Public Property ID_OBJECT() As Integer Implements IDatabaseObject.ID_OBJECT
            Get
                Return mID
            End Get
            Set(ByVal Value As Integer)
                mID = Value
            End Set
        End Property

        Public Sub SetProprietes() Implements IDatabaseObject.SetProprietes

        End Sub

        Public ReadOnly Property TypeDBObjet() As IDatabaseObject.TypeDatabaseObjet Implements IDatabaseObject.TypeDBObjet
            Get
                Return mTypeDBObjet
            End Get
        End Property

        Public Function GetDropSyntaxe() As String Implements IDatabaseObject.GetDropSyntaxe
            Dim R As String = ""
            Return R
        End Function

        Public Function GetCreateSyntaxe(ByVal WithDrop As Boolean) As String Implements IDatabaseObject.GetCreateSyntaxe
            Dim R As String = ""
            Return R
        End Function

        ''' <summary>
        ''' Relays compile events from the executing procedure to the owning database; nothing
        ''' happens when there is no owner.
        ''' </summary>
        Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
            If Not oDB Is Nothing Then
                oDB.onCompile(Code, Silent, Forced)
            End If
        End Sub

        ''' <summary>
        ''' Passes the copy request on to the owning database when there is one.
        ''' </summary>
        Public Sub onCopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
            If Not oDB Is Nothing Then
                oDB.onCopieFicSansDecomp(TabIn, TabOut, KeepVars)
            End If
        End Sub

#End Region

    End Class

    Public Class MyDatabaseRequeteComparer
        Implements System.Collections.IComparer
        Private ObjectCompare As System.Collections.CaseInsensitiveComparer

        Public Sub New()
            ObjectCompare = New System.Collections.CaseInsensitiveComparer
        End Sub

        ''' <summary>
        ''' Orders queries by KeyName ignoring case, which is the default order used by toArray.
        ''' </summary>
        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim R As Integer = 0
            Dim X1, X2 As MyDatabaseRequete
            X1 = CType(x, MyDatabaseRequete)
            X2 = CType(y, MyDatabaseRequete)
            R = ObjectCompare.Compare(X1.KeyName, X2.KeyName)
            Return R
        End Function
    End Class

End Namespace
